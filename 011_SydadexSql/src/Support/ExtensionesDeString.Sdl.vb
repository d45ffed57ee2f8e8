Imports System.Runtime.CompilerServices
Imports Sydadex.Sql.GoldParser

''' <summary>
''' Reading SDL/RenreVo text back into objects: the text is parsed in the deserialization entry of
''' the grammar ("crono_deserialize" for a value, "crono_deserialize_into" for the properties of
''' an existing instance) and the node is converted to the type asked for with CreateFrom.
''' </summary>
Partial Public Module ExtensionesDeString

    Private Const DeserializeMark As String = "crono_deserialize"
    Private Const DeserializeIntoMark As String = "crono_deserialize_into"

    ''' <summary>
    ''' Parses the text after the entry mark and returns the node the entry rule gives, linked to
    ''' the context and initialized as Context does for a script; Nothing for an empty text.
    ''' </summary>
    Private Function ParseEntry(text As String, mark As String, context As Context, config As Config) As Object
        If String.IsNullOrWhiteSpace(text) Then Return Nothing
        If config Is Nothing Then config = New Config
        If context Is Nothing Then context = New Context
        Dim parser As New RenreVoParser($"{mark} {text}") With {.Context = context}
        Dim response = parser.DoParse(config)
        If response = ParseMessage.Empty Then Return Nothing
        If response <> ParseMessage.Accept Then Throw New ParserException(response.ToString)
        Dim result = parser.CurrentReduction.Tag
        If TypeOf result Is ScriptNode Then context.Initialize(DirectCast(result, ScriptNode))
        Return result
    End Function

    ''' <summary>The value a parsed deserializable stands for: the object of a one-object script, the statements of a longer one.</summary>
    Private Function DeserializableValue(node As Object) As Object
        Dim p = TryCast(node, Programa)
        If p Is Nothing Then Return node
        Dim items = p.Items.ToList
        If items.Count = 1 AndAlso TypeOf items.Single Is GenericObjectStm Then
            Dim stm = DirectCast(items.Single, GenericObjectStm)
            Return If(CObj(stm.GenericObject), stm.Object)
        End If
        Return p.StatementList
    End Function

    ''' <summary>The parsed node of a deserializable text, of the node type asked for.</summary>
    <Extension> Friend Function CronoDeserializeNode(Of T)(text As String, Optional context As Context = Nothing, Optional config As Config = Nothing) As T
        Return CType(DeserializableValue(ParseEntry(text, DeserializeMark, context, config)), T)
    End Function

    <Extension> Friend Function TryCronoDeserializeNode(Of T)(text As String) As T
        Try
            Return text.CronoDeserializeNode(Of T)()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <Extension> Friend Function CronoDeserialize(Of T)(text As String, context As Context, Optional config As Config = Nothing) As T
        If config Is Nothing Then config = New Config
        Dim node = DeserializableValue(ParseEntry(text, DeserializeMark, context, config))
        If node Is Nothing Then Return Nothing
        If TypeOf node Is GenericObjectValue Then
            ' An object literal is built first (with this config's base directory); the result is
            ' then converted to T like any other value.
            node = DirectCast(node, GenericObjectValue).Deserialize(config)
        ElseIf TypeOf node Is br AndAlso Not TypeOf node Is Expression Then
            ' A bare value (literal, list...): its value when any object will do; otherwise the
            ' value as an expression, which the serializers of T know how to read.
            If GetType(T) Is GetType(Object) Then Return DirectCast(node, br).NodeValue(config)
            node = New ExpressionUnary(DirectCast(node, br), "")
        End If
        Return CType(GetType(T).CreateFrom(node, config.BaseDirectory), T)
    End Function

    ''' <summary>The object of type T that the SDL text describes.</summary>
    <Extension> Public Function CronoDeserialize(Of T)(text As String) As T
        Return text.CronoDeserialize(Of T)(Nothing, Nothing)
    End Function

    <Extension> Public Function CronoDeserialize(text As String) As Object
        Return text.CronoDeserialize(Of Object)()
    End Function

    <Extension> Public Function TryCronoDeserialize(Of T)(text As String) As T
        Try
            Return text.CronoDeserialize(Of T)()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <Extension> Public Function SydadexDeserialize(Of T)(text As String) As T
        Return text.CronoDeserialize(Of T)()
    End Function

    <Extension> Public Function SydadexDeserialize(text As String) As Object
        Return text.CronoDeserialize(Of Object)()
    End Function

    <Extension> Public Function TrySydadexDeserialize(Of T)(text As String) As T
        Return text.TryCronoDeserialize(Of T)()
    End Function

    ''' <summary>Sets on an existing instance the properties the text assigns (Name=value lines).</summary>
    <Extension> Public Sub CronoDeserializeInto(text As String, instancia As Object)
        text.CronoDeserializeInto(instancia, Nothing)
    End Sub

    <Extension> Friend Sub CronoDeserializeInto(text As String, instancia As Object, config As Config)
        If config Is Nothing Then config = New Config
        Dim node = ParseEntry(AssignmentLinesToList(text), DeserializeIntoMark, Nothing, config)
        Dim list = AssignmentsOf(node)
        If list Is Nothing Then Return
        Dim tipo = If(instancia.GetType.SerializationType, instancia.GetType)
        list.Set(tipo, instancia, config)
    End Sub

    ''' <summary>
    ''' Assignments written one a line (a header, a properties text) as the comma separated list
    ''' the grammar reads: a comma goes before each line that starts, unindented, a new Name=.
    ''' </summary>
    Private Function AssignmentLinesToList(text As String) As String
        If text Is Nothing Then Return Nothing
        Dim lines = text.Lineas
        Dim startsAssignment As New System.Text.RegularExpressions.Regex("^(\[[^\]]+\]|[\p{L}_@][\p{L}\p{Nd}_$]*)\s*=")
        For i = 1 To lines.Count - 1
            If Not startsAssignment.IsMatch(lines(i)) Then Continue For
            Dim prev = i - 1
            Do While prev > 0 AndAlso lines(prev).Trim.Length = 0
                prev -= 1
            Loop
            If lines(prev).Trim.Length > 0 AndAlso Not lines(prev).TrimEnd.EndsWith(",") AndAlso Not lines(prev).TrimEnd.EndsWith("(") Then lines(prev) = lines(prev).TrimEnd & ","
        Next
        Return String.Join(vbCrLf, lines)
    End Function

    Private Function AssignmentsOf(node As Object) As AssignmentList
        If TypeOf node Is AssignmentList Then Return DirectCast(node, AssignmentList)
        If TypeOf node Is GenericObjectValue Then Return DirectCast(node, GenericObjectValue).AssignmentList
        Return Nothing
    End Function

    ''' <summary>The assignments of a header (Name=value lines) as an expression dictionary; empty without a header.</summary>
    <Extension> Public Function ReadExpressionDictionaryHeader(header As String, Optional baseDirectory As IO.DirectoryInfo = Nothing) As ExpressionDictionary
        Dim dic As New ExpressionDictionary
        If baseDirectory IsNot Nothing Then dic.BaseDirectory = New GenericPathString(baseDirectory)
        Dim config As New Config With {.BaseDirectory = dic.BaseDirectory}
        Dim list = AssignmentsOf(ParseEntry(AssignmentLinesToList(header), DeserializeIntoMark, Nothing, config))
        If list Is Nothing Then Return dic
        For Each a In list.Items
            dic.SetItem(a.Name, a.Value.ToExpression)
        Next
        Return dic
    End Function

    ''' <summary>The value of one property of the SDL object the text describes, as T.</summary>
    <Extension> Public Function ReadProperty(Of T)(text As String, propertyName As String, Optional baseDirectory As GenericPathString = Nothing) As T
        Dim config As New Config With {.BaseDirectory = baseDirectory}
        Dim obj = TryCast(DeserializableValue(ParseEntry(text, DeserializeMark, Nothing, config)), GenericObjectValue)
        If obj Is Nothing Then Return Nothing
        Return CType(GetType(T).CreateFrom(obj.ReadProperty(propertyName, config), baseDirectory), T)
    End Function

    <Extension> Public Function TryReadProperty(Of T)(text As String, propertyName As String, Optional baseDirectory As GenericPathString = Nothing) As T
        Try
            Return text.ReadProperty(Of T)(propertyName, baseDirectory)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>The text read as CML: a tree of elements with attributes.</summary>
    <Extension> Public Function ToCronoXml(text As String, Optional baseDirectory As GenericPathString = Nothing) As ICmlElement
        Dim config As New Config With {.BaseDirectory = baseDirectory, .IsParsingCml = True}
        Dim obj = TryCast(DeserializableValue(ParseEntry(text, DeserializeMark, Nothing, config)), GenericObjectValue)
        Return obj?.ToCmlElement(config)
    End Function

    <Extension> Public Function ToCronoXml(text As String, baseDirectory As IO.DirectoryInfo) As ICmlElement
        Return text.ToCronoXml(If(baseDirectory Is Nothing, Nothing, New GenericPathString(baseDirectory)))
    End Function

    ''' <summary>The SDL type named by the text (its name or an obsolete one); Nothing when no type has it.</summary>
    <Extension> Public Function DeserializationSdlType(name As String) As Type
        If String.IsNullOrWhiteSpace(name) Then Return Nothing
        ' DICTIONARY (...) literals (DictionarySerializer) read into the Dictionary class, which has no SDL attribute.
        If name.EsEquivalente("DICTIONARY") Then Return GetType(Dictionary)
        Dim candidates = CurrentDomain.AllSdlTypes.Where(Function(t) t.HasNotInheritedAttribute(Of SDL) AndAlso t.IsSdlNamed(name)).ToList
        If candidates.Count = 0 Then Return Nothing
        ' The most basic of them: the one the others inherit from or implement.
        Dim basic = candidates.FirstOrDefault(Function(c) candidates.All(Function(o) o.InheritsOrImplements(c)))
        Return If(basic, candidates.OrderBy(Function(c) c.SerializationPriority).First)
    End Function

    ''' <summary>The concrete class that an SDL object of this name is read into; Nothing when the name is no SDL type.</summary>
    <Extension> Public Function DeserializationType(name As String) As Type
        Dim sdlType = name.DeserializationSdlType
        If sdlType Is Nothing Then Return Nothing
        Return sdlType.DeserializationType
    End Function

#Region "Código RenreVo"

    ''' <summary>The statement a one-statement script holds, or the whole program.</summary>
    <Extension> Public Function ToInstruction(renreVo As String) As IInstruccion
        Dim program = renreVo.ParseScript
        Dim items = program.Items.ToList
        If items.Count = 1 Then Return items.Single
        Return program
    End Function

    <Extension> Public Function ToCronoConsulta(renreVo As String) As ICronoConsulta
        Return CType(renreVo.ToInstruction, ICronoConsulta)
    End Function

    <Extension> Friend Function ToSydadexConsulta(renreVo As String) As ICronoConsulta
        Return renreVo.ToCronoConsulta
    End Function

    ''' <summary>
    ''' The SQL statements a RenreVo script turns into. The target is the shared context, a Config
    ''' (its context), a SqlDialect, or Nothing (SQL Server).
    ''' </summary>
    <Extension> Public Function Transpile(renreVo As String, target As Object) As IEnumerable(Of String)
        Dim context As ISharedContext
        If TypeOf target Is ISharedContext Then
            context = DirectCast(target, ISharedContext)
        ElseIf TypeOf target Is Config Then
            context = DirectCast(target, Config).Context
        ElseIf TypeOf target Is SqlDialect Then
            context = New SharedContext(DirectCast(target, SqlDialect))
        Else
            context = Nothing
        End If
        Return renreVo.ParseScript.Transpile(context)
    End Function

    ''' <summary>The SQL of a one-statement script.</summary>
    <Extension> Public Function TranspileSingle(renreVo As String, Optional parseOptions As IParseOptions = Nothing) As String
        Dim context As ISharedContext = If(parseOptions Is Nothing, New SharedContext, New SharedContext(parseOptions))
        Return renreVo.Transpile(context).Single
    End Function

    ''' <summary>The text as an expression, read against the catalog given (its business items); Nothing when it is none.</summary>
    <Extension> Public Function ToExpression(text As String, Optional catalog As ICatalog = Nothing) As IExpression
        Dim expr = ExpressionSerializer.ToExpression(text)
        If expr IsNot Nothing AndAlso catalog IsNot Nothing Then expr.Catalog = catalog
        Return expr
    End Function

    <Extension> Public Function TryToExpression(text As String, Optional catalog As ICatalog = Nothing) As IExpression
        Try
            Return text.ToExpression(catalog)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

End Module
