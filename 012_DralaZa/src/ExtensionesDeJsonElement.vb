' Converts System.Text.Json elements into typed objects filled by reflection, XML documents,
' string-keyed dictionaries and lists, and engine objects tagged with a TypeName property. Every
' path recurses through the element tree and uses IsScalar and GetScalarValue to turn leaves into
' CLR values. Any JSON kind other than object or array is treated as a scalar. Properties and
' ArrayItems return nothing for the wrong kind, so recursive walkers can visit any element without
' checking it first.
Imports System.Reflection
Imports System.Text.Json
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Xml.Linq
Imports Sydadex.Sql.ExtensionesDeType

Public Module ExtensionesDeJsonElement
    <Runtime.CompilerServices.Extension()>
    Public Function Deserialize(Of T)(ByVal json As JsonElement) As T
        Return DeserializeOf(json, GetType(T))
    End Function

    ''' <summary>
    ''' Scalars are converted with CreateFrom. An object gets a new instance whose properties are
    ''' matched by name and filled recursively. An array is accepted only when the target is a
    ''' generic enumerable and becomes a list of its item type, so an array aimed at any other type
    ''' returns Nothing.
    ''' </summary>
    Private Function DeserializeOf(ByVal json As JsonElement, ByVal targetType As Type) As Object
        If IsScalar(json) Then
            Dim scalarValue = GetScalarValue(json)
            Dim ret = Sydadex.Sql.ExtensionesDeType.CreateFrom(targetType, scalarValue)

            Return ret
        End If

        If IsObject(json) Then
            Dim ret = targetType.InvokeConstructor()

            For Each p In Properties(json)
                Dim pi = targetType.GetPropertyByName(p.Name)
                If pi Is Nothing Then Continue For 'para ignorar para solo aquellos objetos que estan en el json pero no en el tipo c#
                Dim value = DeserializeOf(p.Value, pi.PropertyType)
                pi.SetValue(ret, value)
            Next

            Return ret
        End If

        If IsArray(json) AndAlso targetType.IsGenericEnumerableType Then
            Dim itemType = targetType.SpecificArgumentType
            Dim list = itemType.CreateList
            For Each item In ArrayItems(json)
                list.Add(DeserializeOf(item, itemType))
            Next
            Return list
        End If

        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToXML(ByVal json As JsonElement) As XDocument
        Dim ret = New XDocument
        Dim root = ret.AddElement("root")
        If IsArray(json) Then
            AddTable(root, "MyTable", json)
        Else
            For Each p In json.EnumerateObject
                AddTable(root, p)
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Used only for a top-level array: each item becomes one element named tableName, and any
    ''' other kind is rejected.
    ''' </summary>
    Private Sub AddTable(ByVal xnode As XContainer, ByVal tableName As String, ByVal token As JsonElement)
        If IsArray(token) Then
            For Each item In token.EnumerateArray
                AddChildren(xnode.AddElement(tableName), item)
            Next
        Else
            Throw New NotExpectedException
        End If
    End Sub

    ''' <summary>
    ''' An array property repeats its name once per item, while an object property gives a single
    ''' element of that name.
    ''' </summary>
    Private Sub AddTable(ByVal xnode As XContainer, ByVal prop As JsonProperty)
        If IsArray(prop.Value) Then
            For Each item In prop.Value.EnumerateArray
                AddChildren(xnode.AddElement(prop.Name), item)
            Next
        Else
            AddChildren(xnode.AddElement(prop.Name), prop.Value)
        End If
    End Sub

    ''' <summary>
    ''' Scalars become element text. An object's scalar properties become child elements, and its
    ''' object or array properties go back through AddTable, so nested arrays turn into repeated
    ''' sibling elements. An array item that is itself an array reaches the final throw.
    ''' </summary>
    Private Sub AddChildren(ByVal xnode As XContainer, ByVal token As JsonElement)
        If IsScalar(token) Then
            xnode.Add(GetScalarValue(token))
            Return
        End If

        If IsObject(token) Then
            For Each p In token.EnumerateObject
                If IsScalar(p.Value) Then
                    Dim name = p.Name
                    ' +1 and -1 are not valid XML element names, so these two are renamed before
                    ' AddElement.
                    Select Case name
                        Case "+1"
                            name = "plus1"
                        Case "-1"
                            name = "minus1"
                    End Select

                    Dim xe = xnode.AddElement(name)
                    Dim value = GetScalarValue(p.Value)
                    Dim valueText As String
                    ' Numbers are written through Double and ToNeutralFormat, and other values
                    ' through ToString with invalid XML characters removed; a JSON null leaves the
                    ' element empty.
                    If value?.GetType.IsNumericType Then
                        valueText = CDbl(value).ToNeutralFormat
                    Else
                        valueText = value?.ToString.CleanInvalidXmlChars
                    End If
                    xe.Add(valueText)
                Else
                    AddTable(xnode, p)
                End If
            Next
            Return
        End If

        Throw New NotImplementedException
    End Sub

    <Runtime.CompilerServices.Extension()>
    Friend Function IsObject(ByVal element As JsonElement) As Boolean
        Return element.ValueKind = JsonValueKind.Object
    End Function

    <Runtime.CompilerServices.Extension()>
    Friend Function IsArray(ByVal element As JsonElement) As Boolean
        Return element.ValueKind = JsonValueKind.Array
    End Function

    <Runtime.CompilerServices.Extension()>
    Friend Function IsScalar(ByVal element As JsonElement) As Boolean
        ' Null and Undefined also count as scalars, so they reach GetScalarValue, which returns
        ' Nothing for them.
        Return Not element.IsObject And Not element.IsArray
    End Function

    <Runtime.CompilerServices.Extension()>
    Friend Function GetScalarValue(ByVal element As JsonElement) As Object
        Dim valueKind = element.ValueKind
        If valueKind = JsonValueKind.String Then
            Return element.GetString()
        End If

        If valueKind = JsonValueKind.True Then
            Return True
        End If

        If valueKind = JsonValueKind.False Then
            Return False
        End If

        If valueKind = JsonValueKind.Number Then
            Dim d As Double = element.GetDouble()
            If Not d.IsInteger Then Return d

            If d > Integer.MaxValue Then
                Return element.GetInt64
            End If
            Try
                Return element.GetInt32
            Catch ex As Exception
            End Try
            Return d
        End If

        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()>
    Friend Function ToNetType(ByVal token As JsonElement) As Object
        If token.IsScalar Then
            Return GetScalarValue(token)
        End If


        If token.IsArray Then
            Dim ts = token.EnumerateArray.Select(AddressOf ToNetType)
            Return ts.ToList
        End If
        If token.IsObject Then
            Dim obj = token
            Dim tn = CStr(obj.GetProperty("TypeName").ToNetType)
            If tn Is Nothing Then Return Nothing


            ' For DICTIONARY, each property other than the two metadata keys is converted to
            ' DictionaryType and stored under its name. That name also becomes the key of
            ' IStringKey items, and Initialize runs only after every item is added.
            If tn = "DICTIONARY" Then
                Dim dicType As Type = CStr(obj.GetProperty("DictionaryType").ToNetType).StringToType
                If dicType IsNot Nothing Then
                    Dim ret As IDictionary = CType(Sydadex.Sql.ExtensionesDeType.MakeSpecificType(GetType(StringDictionary(Of )), dicType).InvokeConstructor, IDictionary)

                    For Each p In obj.EnumerateObject
                        If p.Name.NotIn({"TypeName", "DictionaryType"}) Then
                            Dim item = dicType.CreateFrom(p.Value.ToNetType)
                            If TypeOf item Is IStringKey Then DirectCast(item, IStringKey).Key = p.Name
                            ret.Add(p.Name, item)
                        End If
                    Next
                    If TypeOf ret Is IInitialize Then
                        DirectCast(ret, IInitialize).Initialize()
                    End If
                    Return ret
                Else
                    Return Nothing
                End If
            End If

            'tipo Json del engine
            Dim tn2 = CurrentDomain.DeserializationSdlType(tn)
            ' Any other TypeName is resolved through DeserializationSdlType. Only settable
            ' serializable properties present in the JSON are assigned, and the rest keep their
            ' constructor values until Initialize runs last.
            Dim nu = tn2.ConcreteType.InvokeConstructor
            For Each p In Sydadex.Sql.ExtensionesDeType.GetSerializableProperties(tn2)
                If p.SetMethod Is Nothing Then Continue For
                Dim jp As JsonElement
                If obj.TryGetProperty(p.Name, jp) Then
                    Dim value2 = jp.ToNetType

                    p.SetValue(nu, p.PropertyType.CreateFrom(value2))
                End If
            Next
            If TypeOf nu Is IInitialize Then
                DirectCast(nu, IInitialize).Initialize()
            End If
            Return nu
        End If
        Return token
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function TryGetPropertyIfExists(Of T)(ByVal item As JsonElement, ByVal name As String) As T
        Return [Try](Function() GetPropertyIfExists(Of T)(item, name), Nothing)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetPropertyIfExists(Of T)(ByVal item As JsonElement, ByVal name As String) As T
        Dim value As JsonElement
        If item.TryGetProperty(name, value) Then
            Return CType(GetType(T).CreateFrom(value.GetScalarValue), T)
        End If
        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Properties(ByVal element As JsonElement) As IEnumerable(Of JsonProperty)
        If element.IsObject Then Return element.EnumerateObject
        Return {}
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ArrayItems(ByVal element As JsonElement) As IEnumerable(Of JsonElement)
        If element.IsArray Then Return element.EnumerateArray
        Return {}
    End Function

    <Runtime.CompilerServices.Extension()>
    Private Function ToObject(ByVal item As JsonElement) As Object
        If item.IsScalar Then Return item
        If item.IsObject Then Return item.ToDictionary
        If item.IsArray Then
            Return item.ArrayItems.Select(Function(i) i.ToObject()).ToList
        End If
        Throw New NotExpectedException
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToDictionary(ByVal element As JsonElement) As StringDictionary(Of Object)
        Dim ret As New StringDictionary(Of Object)
        For Each p In element.Properties
            ret.Add(p.Name, p.Value.ToObject)
        Next
        Return ret
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function RemoveNodesElement(ByVal element As JsonElement) As JsonElement
        Dim dic = element.ToDictionary
        RemoveNodesElement(dic)
        Return dic.JsonSerialize.JsonDeserialize(Of JsonElement)()
    End Function

    <Runtime.CompilerServices.Extension()>
    Private Sub RemoveNodesElement(ByVal obj As Object)
        If TypeOf obj Is StringDictionary(Of Object) Then
            Dim dic = DirectCast(obj, StringDictionary(Of Object))
            For Each p In dic
                ' Children are processed first, so inner nodes wrappers are already collapsed when
                ' the parent is checked.
                RemoveNodesElement(p.Value)
                If TypeOf p.Value Is StringDictionary(Of Object) Then

                    Dim dic2 = DirectCast(p.Value, StringDictionary(Of Object))
                    If dic2.Count = 1 Then
                        If dic2.Keys.Single = "nodes" Then
                            dic(p.Key) = dic2.Single.Value
                        End If
                    End If
                End If
            Next
            Return
        End If

        If TypeOf obj Is List(Of Object) Then
            For Each item In CType(obj, List(Of Object))
                RemoveNodesElement(item)
            Next
            Return
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function FindPropertyValue(Of T)(ByVal element As JsonElement, ByVal propertyName As String) As T
        Dim iguales = AllProperties(element).Where(Function(p) p.Name.EsEquivalente(propertyName)).ToList
        If iguales.Count = 0 Then Return CType(GetType(T).DefaultValue, T)
        Return iguales.First.Value.Deserialize(Of T)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToDataSet(ByVal element As JsonElement) As DataSet
        Return element.ToString.JsonToDataset
    End Function

    <Runtime.CompilerServices.Extension()>
    Private Iterator Function AllProperties(ByVal element As JsonElement) As IEnumerable(Of JsonProperty)
        For Each prop In element.Properties
            Yield prop
            For Each child In prop.Value.AllProperties
                Yield child
            Next
        Next
        For Each item In element.ArrayItems
            For Each child In item.AllProperties
                Yield child
            Next
        Next
    End Function

End Module
