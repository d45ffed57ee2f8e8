Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeJsonElement

    Public Const DictionaryTypeName As String = "DICTIONARY"
    Public Const DictionaryTypeNamePropertyName As String = "DictionaryType"


    ''' <summary>
    ''' Parsed once and kept for the module's lifetime, so path lookups that miss can return a Null
    ''' element that stays valid for callers.
    ''' </summary>
    Private ReadOnly JsonNullElement As JsonElement = JsonDocument.Parse("null").RootElement

#Region "    Deserialize (JsonElement deserialización)"

    ' <summary>
    '   Deserializa el elemento JSON al tipo T. Resuelve listas genéricas (List(Of X))
    '   y crea los valores escalares a partir del tipo destino.
    ' </summary>
    Public Function Deserialize(Of T)(json As JsonElement) As T
        Return DeserializeOf(json, GetType(T))
    End Function

    Private Function DeserializeOf(json As JsonElement, targetType As Type) As Object
        ' The order matters: scalars, then objects, then generic lists, and only then non-generic
        ' lists.
        If IsScalar(json) Then
            Return CreateFrom(targetType, GetScalarValue(json), Nothing)
        End If

        If IsObject(json) Then
            ' crear instancia del tipo destino
            Dim obj = targetType.InvokeConstructor
            For Each prop In Properties(json)
                ' buscar la propiedad destino
                Dim p = targetType.GetPropertyByName(prop.Name)
                ' JSON properties with no matching target property are skipped without error.
                If p IsNot Nothing Then
                    Dim value = DeserializeOf(prop.Value, p.PropertyType)
                    p.SetValue(obj, value)
                End If
            Next
            Return obj
        End If


        ' list(of x)
        If IsArray(json) AndAlso targetType.IsGenericEnumerableType() Then

            Dim itemType = targetType.SpecificArgumentType
            Dim teList = CreateList(itemType)
            For Each e In ArrayItems(json)
                teList.Add(DeserializeOf(e, itemType))
            Next
            Return teList
        End If

        If IsArray(json) Then
            ' Deserializar colecciones no genéricas (IEnumerable, IList, etc.)
            Return ArrayItems(json).Select(Function(item) Deserialize(Of Object)(item)).ToList
        End If

        Return Nothing
    End Function

#End Region

    Private Sub AddTable(xnode As XContainer, tableName As String, token As JsonElement)
        If IsArray(token) Then
            ' Each array item becomes its own element with the same name, one per row.
            For Each array In token.EnumerateArray
                AddChildren(xnode.AddElement(tableName), array)
            Next
        Else
            Throw New NotExpectedException
        End If
    End Sub

    Private Sub AddTable(xnode As XContainer, prop As JsonProperty)
        If IsArray(prop.Value) Then
            For Each array In prop.Value.EnumerateArray
                AddChildren(xnode.AddElement(prop.Name), array)
            Next
        Else
            ' A single object under a property becomes one element rather than a repeated row.
            AddChildren(xnode.AddElement(prop.Name), prop.Value)
        End If
    End Sub


    Private Sub AddChildren(xnode As XContainer, token As JsonElement)
        If IsScalar(token) Then
            xnode.Add(GetScalarValue(token))
        ElseIf IsObject(token) Then

            For Each x In token.EnumerateObject
                If IsScalar(x.Value) Then
                    ' son las propiedades
                    Dim nodeName = x.Name
                    ' "+1" and "-1" are not valid XML element names, so they are renamed. Other
                    ' names pass through unchanged.
                    If nodeName = "+1" Then nodeName = "plus1"
                    If nodeName = "-1" Then nodeName = "minus1"

                    Dim xparent = xnode.AddElement(nodeName)
                    Dim value = GetScalarValue(x.Value)
                    Dim valueString As String
                    ' A JSON null makes this condition Nothing, which If treats as False. The
                    ' element is then left empty.
                    If value?.GetType.IsNumericType Then
                        ' Integer, Long and Double values all go through Double so they share one
                        ' numeric formatting path.
                        valueString = CDbl(value).ToNeutralFormat
                    Else
                        valueString = value?.ToString.CleanInvalidXmlChars
                    End If
                    xparent.Add(valueString)
                Else
                    ' con datos en el formato json
                    AddTable(xnode, x)
                End If
            Next
        Else
            ' An array directly inside an array arrives here and throws.
            Throw New NotImplementedException
        End If
    End Sub

    <Extension>
    Friend Function IsObject(element As JsonElement) As Boolean
        Return element.ValueKind = JsonValueKind.Object
    End Function

    <Extension>
    Friend Function IsArray(element As JsonElement) As Boolean
        Return element.ValueKind = JsonValueKind.Array
    End Function

    <Extension>
    Public Function GetScalarValueOrJsonString(element As JsonElement) As Object
        If element.IsScalar Then
            Return GetScalarValue(element)
        Else
            Return element.NiceToString
        End If
    End Function

    <Extension>
    Public Function ToJsonElement(obj As JsonObject) As JsonElement
        Return obj.ToString.ToJsonElement
    End Function

    <Extension>
    Friend Function IsScalar(element As JsonElement) As Boolean
        ' Null and Undefined count as scalars too. GetScalarValue returns Nothing for them.
        Return Not element.IsObject And Not element.IsArray
    End Function


    <Extension>
    Public Function GetScalarValue(element As JsonElement) As Object
        If element.ValueKind = JsonValueKind.String Then
            Return element.GetString
        ElseIf element.ValueKind = JsonValueKind.True Then
            Return True
        ElseIf element.ValueKind = JsonValueKind.False Then
            Return False
        ElseIf element.ValueKind = JsonValueKind.Number Then
            ' A JSON number is read as Double first only to test for a fraction. Whole values up
            ' to Integer.MaxValue are returned as Integer and larger ones as Long. For example 7
            ' gives Integer, 3000000000 gives Long and 2.5 gives Double.
            Dim number = element.GetDouble
            If Not number.IsInteger Then
                Return number
            Else
                If number > Integer.MaxValue Then
                    Return element.GetInt64
                Else
                    ' GetInt32 throws for whole numbers it cannot read as Int32, such as
                    ' -3000000000 or text like 1.0 and 1e3. The catch returns those as Double.
                    Try
                        Return element.GetInt32
                    Catch ex As Exception
                        Return number
                    End Try
                End If
            End If
        Else
            Return Nothing
        End If
    End Function


    <Extension>
    Public Function ExistsProperty(item As JsonElement, name As String) As Boolean
        ' TryGetProperty throws when item is not a JSON object, so callers must check ValueKind
        ' first, as GetJsonProperty does.
        Return item.TryGetProperty(name, Nothing)
    End Function


    ' Devuelve los items de un array JSON provenientes de la propiedad name
    <Extension()>
    Public Function GetJsonPropertyItems(item As JsonElement, name As String) As IEnumerable(Of JsonElement)
        ' A missing property gives the Null element, so this returns an empty sequence.
        Dim p = item.GetJsonProperty(name).ArrayItems
        Return p
    End Function

    ' Devuelve la propiedad de un json (se puede usar la / para acceder a propiedades anidadas)
    <Extension()>
    Public Function GetJsonProperty(item As JsonElement, name As String) As JsonElement
        ' Accede a propiedades anidadas con /
        Dim list = name.SplitSlashes
        ' Walks one segment per slash. A missing segment or a non-object on the way returns the
        ' shared Null element instead of throwing.
        For Each propertyName In list
            If item.ValueKind = JsonValueKind.Object AndAlso item.ExistsProperty(propertyName) Then
                item = item.GetProperty(propertyName)
            Else
                Return JsonNullElement
            End If
        Next

        Return item
    End Function


    ' Verifica si existe la propiedad con name. Si existe devuelve su valor. Si no, la vuelve vacía
    <Extension()>
    Public Function GetPropertyIfExists(Of T)(item As JsonElement, name As String) As T
        Return GetPropertyIfExistsOfType(item, GetType(T), name)
    End Function

    <Extension()>
    Public Function GetPropertyIfExistsOfType(item As JsonElement, returnType As Type, name As String) As Object
        Dim list = name.SplitSlashes
        ' For a multi-segment name such as AccessToken/access_token, the parent is resolved first.
        ' If it is missing, the ValueKind check below yields Nothing.
        If list.Count > 1 Then
            ' AccessToken/access_token
            ' Buscar iterativamente la propiedad
            item = item.GetJsonProperty(list.AllButLast.Join("/"))
            Return GetPropertyIfExistsOfType(item, returnType, list.Last)
        End If

        Dim j As JsonElement
        If item.ValueKind = JsonValueKind.Object AndAlso item.TryGetProperty(name, j) Then
            ' An object or array property gives Nothing from GetScalarValue, so only scalar values
            ' reach the target type intact.
            Return returnType.CreateFrom(j.GetScalarValue, Nothing)
        End If

        Return Nothing
    End Function

    <Extension()>
    Public Function Properties(element As JsonElement) As IEnumerable(Of JsonProperty)
        If element.IsObject Then
            Return element.EnumerateObject
        Else
            ' Returning an empty sequence lets callers iterate any element kind without checking
            ' it first.
            Return {}
        End If
    End Function

    <Extension()>
    Public Function ArrayItems(element As JsonElement) As IEnumerable(Of JsonElement)
        If element.IsArray Then
            Return element.EnumerateArray
        Else
            Return {}
        End If
    End Function

    Private Function ToObject(item As JsonElement) As Object
        If item.IsScalar Then
            ' Scalars are kept as JsonElement values here. Clean is the variant that unwraps them
            ' to plain values.
            Return item
        ElseIf item.IsObject Then
            Return item.ToDictionary
        ElseIf item.IsArray Then
            Return item.ArrayItems.Select(Function(i) ToObject(i)).ToList
        Else
            Throw New NotExpectedException
        End If
    End Function

    ' Convierte el elemento JsonElement en un StringDictionary(Of Object) sin analizar las subclaves
    <Extension()>
    Public Function ToDictionary(element As JsonElement) As StringDictionary(Of Object)
        Dim dic As New StringDictionary(Of Object)
        For Each prop In element.Properties
            dic.Add(prop.Name, ToObject(prop.Value))
        Next
        Return dic
    End Function


    <Extension()>
    Public Function RemoveNodesElement(element As JsonElement) As JsonElement
        Dim dic = element.ToDictionary
        RemoveNodesElement(dic)
        ' The result is rebuilt from the dictionary, so it is a new element, not a view over the
        ' input.
        Return dic.JsonSerialize.JsonDeserialize(Of JsonElement)
    End Function

    Private Sub RemoveNodesElement(obj As Object)
        If TypeOf obj Is StringDictionary(Of Object) Then

            Dim dic = CType(obj, StringDictionary(Of Object))
            For Each kp In dic
                ' Children are processed before their parent, so nested wrappers collapse from the
                ' inside out. For example {"a":{"nodes":[1,2]}} becomes {"a":[1,2]}.
                RemoveNodesElement(kp.Value)
                If TypeOf kp.Value Is StringDictionary(Of Object) Then
                    Dim dic2 = CType(kp.Value, StringDictionary(Of Object))
                    If dic2.Count = 1 AndAlso dic2.Keys.Single = "nodes" Then
                        dic(kp.Key) = dic2.Single.Value
                    End If
                End If
            Next
        ElseIf TypeOf obj Is List(Of Object) Then
            For Each item In CType(obj, List(Of Object))
                RemoveNodesElement(item)
            Next
        End If

    End Sub
    '''<summary>
    ''' Buscar, en todo el json, la primera propiedad con el nombre "propertyName" y obtener su valor
    ''' 
    ''' Si no existe devuelve el 0 del tipo "T"
    '''</summary>
    <Extension()>
    Public Function FindPropertyValue(Of T)(element As JsonElement, propertyName As String) As T

        ' AllProperties is depth-first, so "first" means a property is found before anything
        ' nested inside it and before later siblings.
        Dim list = AllProperties(element).Where(Function(p) p.Name.EsEquivalente(propertyName)).ToList
        If list.Count = 0 Then
            Return DefaultValue(GetType(T))
        Else
            Return Deserialize(Of T)(list.First.Value)
        End If

    End Function

#Region "Clean"
    <Extension()>
    Public Function Clean(obj As JsonElement) As Object
        Dim v = obj
        If v.ValueKind = JsonValueKind.Object Then
            Dim o As New ObjectDictionary
            For Each prop In v.EnumerateObject
                o.Add(prop.Name, Clean(prop.Value))
            Next
            Return o
        ElseIf v.IsScalar Then
            ' Scalars become plain .NET values, and a JSON null becomes Nothing.
            Return v.GetScalarValue
        ElseIf v.IsArray Then
            Dim a = v.EnumerateArray.Select(Function(item) New With {.item = item, .cleaned = Clean(item)}).Select(Function(x) x.cleaned)
            Return a.ToList
        Else
            Return obj
        End If
    End Function
#End Region

#Region "ToList"

    ''' <summary>
    '''  Convierte un array json en una lista de Dictionary con los valores escalares de cada elemento
    ''' </summary>
    <Extension()>
    Public Function ToList(element As JsonElement) As List(Of Dictionary(Of String, Object))
        Dim list As New List(Of Dictionary(Of String, Object))

        For Each array In element.ArrayItems
            Dim dic As New Dictionary(Of String, Object)
            For Each prop In array.Properties
                ' Nested objects and arrays are stored as Nothing. Items that are not objects give
                ' empty dictionaries, and a repeated property name makes Dictionary.Add throw.
                dic.Add(prop.Name, prop.Value.GetScalarValue)
            Next
            list.Add(dic)
        Next

        Return list

    End Function


#End Region

#Region "WebToken"


    <Extension()>
    Public Function ToWebToken(jsonToken As JsonElement) As WebToken
        Dim token As New WebToken(jsonToken)
        ' Returns Nothing when the token has no access token, so callers test for Nothing.
        If token.AccessToken Is Nothing Then
            Return Nothing
        Else
            Return token
        End If
    End Function

#End Region

#Region "ToIdentedString"

    <Extension()>
    Public Function ToIdentedString(element As JsonElement) As String
        Dim o As New JsonSerializerOptions With {
            .WriteIndented = True
        }
        Return JsonSerializer.Serialize(element, o)
    End Function

#End Region


    <Extension()>
    Public Sub LoadInto(Of T)(jsonElement As JsonElement, ByVal item As T)

        ' Every property marked with PathAttribute is overwritten, with Nothing or the type
        ' default when its path is missing.
        For Each p In item.GetType.GetPropertiesWithAttribute(Of PathAttribute)
            Dim attribute = p.GetAttribute(Of PathAttribute)
            Dim item2 = jsonElement.GetPropertyIfExistsOfType(p.PropertyType, attribute.Path)
            p.SetValue(item, item2)
        Next
    End Sub

    <Extension>
    Public Function JsonPath(element As JsonElement, path As String) As IEnumerable(Of JsonElement)
        ' Null or Undefined input yields no results instead of being walked.
        If element.IsValueKindNull Then
            Return {}
        End If
        Dim jp = New JsonPath(element, Nothing)
        Return jp.SelectPath(path, 0).Select(Function(p) p.Element)
    End Function

    ''' <summary>
    ''' <para>
    ''' Convierte un Json en un DataTable
    ''' </para>
    ''' 
    ''' <param>
    ''' <b>PATH:</b> El path es una ruta para acceder a las propiedades y arrays del canon del DataTable
    ''' Por ejemplo, para serializar
    ''' </param>
    ''' <para>
    ''' { datos: [ √{ cadena="a", valor=1 }, { cadena="b", valor=2 }],
    '''   fechas: [ {fecha = 1973/02/04, descripcion= "nacimiento de nelson mandela" }, etc.
    '''  }
    ''' </para>
    ''' <para>
    ''' Si se pasa como argumentos path:="datos" salen 2 filas un la única columna "datos" y contenido en alguna de las 2 filas "a", 1, "b", 2.
    ''' Si se pasa path:="datos/valor" entonces se produce un DataTable con 2 filas (por el array de datos) y con una única columna "valor", y con contenido 1, 2
    ''' Si se pasa path:="/fechas" se produce un DataTable con 2 columnas ("fecha", "descripcion") y 1 fila "1973/02/04" "nacimiento de nelson mandela"
    ''' El argumento columns permite limitar las columnas generadas. Por ejemplo, columns:= "valor;descripcion"
    ''' </para>
    ''' </summary>
    <Extension>
    Public Function ToDataTable(element As JsonElement, path As String, columns As IEnumerable(Of String)) As DataTable
        Return {element}.ToDataTable(path, columns)
    End Function

    <Extension>
    Public Function ToDataTable(element As JsonElement, path As String, columns As String) As DataTable
        ' Columns are separated by semicolons. Nothing stays Nothing, which selects the
        ' single-column mode.
        Return {element}.ToDataTable(path, columns?.Split(";"))
    End Function

    <Extension>
    Public Function SkipValueKindNull(elements As IEnumerable(Of JsonElement)) As IEnumerable(Of JsonElement)
        Return elements.Where(Function(item) Not item.IsValueKindNull)
    End Function

    <Extension>
    Public Function IsValueKindNull(element As JsonElement) As Boolean
        ' default(JsonElement) has ValueKind Undefined, so it is treated the same as a JSON null.
        Return element.ValueKind.IsIn(JsonValueKind.Null, JsonValueKind.Undefined)
    End Function


    ' Genera una lista de los paths filtrados de todos los elementos del 
    <Extension>
    Public Function RowsPaths(elements As IEnumerable(Of JsonElement), path As String) As List(Of JsonPath)

        ' elementos de 1er nivel, en estos elementos se buscará iterativamente los paths
        ' y serán las filas del DataTable resultante
        ' Por ejemplo, si json={ datos: [ {a=1, b=2}, {a=3, b=4}], fechas: [ ]}
        ' Entonces, si path es "datos" en este lista, contendria 2 elementos
        ' {a=1, b=2}, {a=3, b=4})
        Dim pathsList = elements.Select(Function(e) New JsonPath(e, Nothing)).
                    SelectMany(Function(p) p.SelectPath(path, 0)).ToList

        ' Si el path es un array simple, ponemos los elemento como filas
        ' Por ejemplo, en el caso anterior porque se ha seleccionado el array datos
        ' en el ejemplo, la lista path nos quedaria con 2 elementos {a=1, b=2}, {a=3, b=4})
        ' que serán las 2 filas del dataTable resultante
        If pathsList.Count = 1 AndAlso pathsList.Single.Element.IsArray Then
            ' Expands to one row per item only when exactly one match is an array. With two or
            ' more matches, each match stays a single row even if it is an array.
            pathsList = pathsList.Single.Element.ArrayItems.Select(Function(e) New JsonPath(e, pathsList.Single)).ToList
        End If
        Return pathsList
    End Function


    ' Genera un dataTable
    <Extension>
    Public Function ToDataTable(elements As IEnumerable(Of JsonElement), path As String, columns As IEnumerable(Of String)) As DataTable

        Dim pathsList = elements.RowsPaths(path)

        Dim table = New DataTable()
        ' Without columns, each row holds the matched element's text in one String column named
        ' after the path.
        If columns.IsNullOrEmpty Then

            ' una columna que contiene el path de la ruta
            ' y una fila por path
            Dim c = ValmeZo.JsonPath.GetColumnName(path)
            table.AddColumn(Of String)(c)
            For Each p In pathsList
                table.Rows.Add(p.Element.ToString)
            Next
        Else
            Dim cList As New List(Of String)
            For Each c In columns
                If c <> "*" Then
                    cList.Add(c)
                ElseIf Not pathsList.IsNull Then
                    ' The "*" column takes its property names from the first row only. Properties
                    ' that appear only in later rows get no column, and with no rows "*" adds
                    ' nothing.
                    For Each prop In (pathsList.FirstOrDefault?.Element.Properties).EmptyIfNull
                        cList.Add(prop.Name)
                    Next
                End If
            Next
            For Each c In cList
                table.AddColumn(Of Object)(ValmeZo.JsonPath.GetColumnName(c))
            Next

            Dim i = 0
            For Each p In pathsList
                Dim itemList As New List(Of Object)
                For Each c In cList
                    Dim p2 = p.SelectPath(c, i).NullIfEmpty
                    ' No match gives DBNull, one match gives its scalar or JSON text, and several
                    ' matches give their string values joined by commas.
                    If p2 Is Nothing Then
                        itemList.Add(DBNull.Value)
                    ElseIf p2.Count = 1 Then
                        itemList.Add(p2.Single.Element.GetScalarValueOrJsonString())
                    Else
                        Dim v = p2.Select(Function(item) New With {.item = item, .stringValue = CStr(item.Element.GetScalarValueOrJsonString())}).Select(Function(a) a.stringValue)
                        itemList.Add(v.JoinComma)
                    End If
                Next
                table.Rows.Add(itemList.ToArray)
                i += 1
            Next

        End If
        Return table
    End Function


    <Extension>
    Public Sub AddIfNotNull(Of T)(json As JsonObject, propertyName As String, value As T)
        ' A null value neither adds the property nor removes one that already exists.
        If Not value.IsNull Then
            json(propertyName) = JsonValue.Create(value)
        End If
    End Sub

    ' Recorre recursivamente todas las propiedades del json, incluidas las de los arrays
    Private Iterator Function AllProperties(element As JsonElement) As IEnumerable(Of JsonProperty)
        ' For an object only the first loop yields and for an array only the second, because
        ' Properties and ArrayItems return empty for other kinds.
        For Each prop In element.Properties
            Yield prop
            For Each child In AllProperties(prop.Value)
                Yield child
            Next
        Next
        For Each item In element.ArrayItems
            For Each child In AllProperties(item)
                Yield child
            Next
        Next
    End Function
End Module
