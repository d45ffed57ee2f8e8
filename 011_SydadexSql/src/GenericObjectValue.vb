''' <summary>
''' Represents an object literal written as a type name followed by a list of named assignments, and
''' turns it into text or into a live object. Code prints it back as "Name (a, b)" on one line or as
''' a tabulated block, and prints nothing in SQL mode. Deserialize builds the object: a "DATA
''' SOURCE" name becomes a data source, a single encrypted "Data" assignment is decrypted, and other
''' types are created and filled from the assignments. Value, Evaluate and ToCmlElement all reuse
''' that path or read the assignment list directly.
''' </summary>
Class GenericObjectValue
    Inherits ExpressionValue

    Friend ReadOnly ObjectTypeName As ObjectTypeName
    Friend AssignmentList As AssignmentList

    Sub New(tipo As ObjectTypeName, definicion As AssignmentList)
        MyBase.New(Nothing)
        ObjectTypeName = tipo
        ' A missing definition becomes an empty list, so callers that loop over
        ' AssignmentList.Items get no items instead of a null. The field is not ReadOnly and can
        ' still be reassigned later.
        AssignmentList = IfIsNull(definicion, New AssignmentList())
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return ObjectTypeName?.Name
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        Dim nombre As SqlString = ObjectTypeName.Code(config)
        ' In SQL mode an object literal has no SQL form, so no text is returned.
        If config.IsSql Then Return Nothing
        ' Data sources are printed by serializing the built data source object, not by echoing the
        ' assignments.
        If IsDataSource() Then
            Dim ds = CreateDataSource(config)
            Return ds.CronoSerialize
        Else
            If AssignmentList Is Nothing Then
                Return $"{nombre} ()"
            Else
                Dim lista As New List(Of String)()
                Dim todoEnUnaLinea As Boolean = False
                For Each item In AssignmentList.Items
                    Dim command = item.Code(config).TrimCrLf
                    ' The flag is raised when any item prints on more than one line or holds a
                    ' nested object. Once it is raised, every item goes on its own line.
                    If command.LinesCount > 1 Or TypeOf item.Value Is GenericObjectValue Then
                        todoEnUnaLinea = True
                    End If
                    lista.Add(command)
                Next
                ' The type can force one line even when the flag is raised. For example, items "A
                ' = 1" and "B = 2" give "Name (A = 1, B = 2)".
                If SerializeInOneLine() Or Not todoEnUnaLinea Then
                    Dim x As String = String.Join(", ", lista).EnUnaLinea
                    Return $"{nombre} ({x})"

                Else
                    Dim sb As New System.Text.StringBuilder()
                    sb.Append($"{nombre} ")
                    ' Items are joined with a comma and line break, then indented and wrapped in
                    ' parentheses after the name.
                    Dim nn As String = String.Join("," & vbCrLf, lista)
                    sb.AppendTabulatedLinesInParentheses(nn)
                    Return sb.ToString
                End If
            End If
        End If

    End Function

    Private Function SerializeInOneLine() As Boolean
        If DeserializationType Is Nothing Then Return False
        Return DeserializationType.SerializeInOneLine()
    End Function

    Public ReadOnly Property DeserializationType() As Type
        Get
            Return ObjectTypeName.DeserializationType
        End Get
    End Property


    Friend Overrides Function Deserialize(config As Config) As Object
        ' The target type is looked up from the name before the checks, so a name with no known
        ' type falls through to return Nothing.
        Dim sdlType = ObjectTypeName.Name.DeserializationSdlType
        If config Is Nothing Then Throw New NotExpectedException()
        If IsDataSource() Then
            Return CreateDataSource(config)
        ElseIf sdlType Is Nothing Then
            Return Nothing
        ElseIf sdlType.ConcreteTypes().Count = 0 Then
            'Es una interfaz IInfo, IEntity etc
            Return Nothing
        ElseIf sdlType.HasAttribute(Of SerializeEncryptedAttrribute) AndAlso (AssignmentList.EmptyIfNull()).Count = 1 AndAlso AssignmentList.Single().Name = "Data" Then
            Dim data = AssignmentList.Single.NodeValue(config).ToString
            Dim dataDecrypted = data.Decrypt()
            Dim ret = dataDecrypted.CronoDeserialize()
            Return ret
        Else
            ' Every other case builds and fills an instance, timed under the
            ' "DeserializeObjectTypeName" label.
            Return LogTime.Log(Of Object)("DeserializeObjectTypeName", Function() DeserializeObjectTypeName(sdlType, config))
        End If

    End Function

    Private Function DeserializeObjectTypeName(sdlType As Type, config As Config) As Object
        Dim instancia As Object = ObjectTypeName.Create(config)

        ' Properties are set before any serializer unwrapping or initialization, so those later
        ' steps see the filled instance.
        LogTime.Log($"SetAllProperties ({sdlType.FullName})", Sub() AssignmentList?.Set(sdlType, instancia, config))
        ' An instance whose type is built from the generic Serializer is replaced by the object
        ' its Deserialize returns. The later checks apply to that result.
        If instancia?.GetType.GetArgumentFromConstructedGenericType(GetType(Serializer(Of ))) IsNot Nothing Then
            instancia = DirectCast(instancia, IDeserializer).Deserialize()
        End If
        If TypeOf instancia Is IInitialize Then
            Initialize(TryCast(instancia, IInitialize), config)
        End If

        ' A catalog result is also stored in Catalog as well as being returned.
        If TypeOf instancia Is ICatalog Then Catalog = instancia

        Return instancia
    End Function

    ''' <summary>Without options given to the reading, the object is initialized with the default ones.</summary>
    Private Sub Initialize(instancia As IInitialize, config As Config)
        LogTime.Log($"Initialize ({instancia.GetType.ToString})", Sub() instancia.Initialize(If(config.InitializationOptions, New InitializationOptions)))
    End Sub

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return New Expression() {}
    End Function

    Public Function ReadProperty(propertyName As String, config As Config) As Object
        If AssignmentList IsNot Nothing Then
            ' The first assignment whose name matches is used. A missing name gives Nothing, as
            ' does an empty list.
            Dim x = (From a In AssignmentList.Items Where a.Name().EsEquivalente(propertyName)).FirstOrDefault()
            Return x?.NodeValue(config)
        Else
            Return Nothing
        End If
    End Function

    Friend Function ToCmlElement(config As Config) As ICmlElement
        Dim ret = New CmlElement With {.Name = ObjectTypeName.Name}
        For Each a In AssignmentList.Items
            ' The "Items" assignment becomes child elements and never an attribute. A single
            ' nested object gives a one-element list, a list keeps only its nested objects, and
            ' any other value is dropped.
            If a.Name = "Items" Then
                If a.Value IsNot Nothing AndAlso TypeOf a.Value Is GenericObjectValue Then
                    ret.Items = {TryCast(a.Value, GenericObjectValue).ToCmlElement(config)}.ToList()
                ElseIf TypeOf a.Value Is ListValue Then
                    ret.Items = (From it In (TryCast(a.Value, ListValue).Items) Where TypeOf it Is GenericObjectValue).Select(Function(it) TryCast(it, GenericObjectValue).ToCmlElement(config)).ToList
                End If
            Else
                Dim v As Object
                ' Nested objects are kept as they are instead of evaluated, so CreateFrom receives
                ' the object literal itself.
                If TypeOf a.Value Is GenericObjectValue Then
                    v = TryCast(a.Value, GenericObjectValue)
                Else
                    v = a.NodeValue(config)
                End If
                ' Null values add no attribute.
                If v Is Nothing Then
                    'Empty value
                Else
                    Dim expr = CType(GetType(IExpression).CreateFrom(v), IExpression)
                    ret.Attributes.Add(a.Name, expr)
                End If
            End If


        Next
        Return ret
    End Function

    Public Overrides Function Value() As Object
        ' A fresh Config is used on each call, so settings from a caller's config do not reach
        ' this deserialization.
        Dim config = New Config()
        Return Deserialize(config)
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        ' A result that can itself be evaluated is evaluated with the caller's config. Any other
        ' result is returned as built.
        If TypeOf Value() Is IEvaluable Then
            Return TryCast(Value(), IEvaluable).Evaluate(config)
        ElseIf TypeOf Value() Is IExpression Then
            Return TryCast(Value(), IExpression).Evaluate(config)
        Else
            Return Value()
        End If

    End Function

    Private Function IsDataSource() As Boolean
        Return ObjectTypeName.Name.EsEquivalente("DATA SOURCE")
    End Function

    Private Function CreateDataSource(config As Config) As IDataSource
        Dim x = AssignmentList
        Dim ds As IDataSource
        ' The "Type" assignment chooses the class. An unlisted or missing type falls back to
        ' DatasourceGeneric.
        Select Case x.Item(Of String)("Type", config)
            Case "SqlServer"
                ds = New DatasourceSqlServer(x, config)
            Case "SqlServerFile"
                ds = New DatasourceSqlServerFile(x, config)
            Case "Generic"
                ds = New DatasourceGeneric(x, config)
            Case "NamedDatasource"
                ds = New DatasourceNamed(x, config)
            Case Else
                ds = New DatasourceGeneric(x, config)
        End Select
        ' The name is assigned after construction from the "Name" assignment, whatever the type.
        ds.Name = x.Item(Of String)("Name", config)
        Return ds
    End Function

End Class
