' Keeps a flat key/value view of a YAML front-matter header, with each value stored as raw YAML
' text and decoded only when read. Constructors either parse header text, splitting it into
' entries through KeyValues and StringDictionary, or build entries from an object's
' YAML-serializable properties. Every lookup goes through FindKey, which falls back to a
' normalized form of the key. Because of that, GetValue, AddYamlValue, RemoveYamlValue and
' YamlDeserializInto match keys across dash, underscore and case differences. The text is written
' back out through YamlHeader, HeaderWithMarks and YamlAndContent.
Imports System.Reflection
Imports System.Text
Imports System.Text.Json
Imports Sydadex.Sql

Public Class YamlDictionary
    Public Const Mark = "---"
    ''' <summary>
    ''' Keys keep the spelling they were stored with; values are undecoded YAML text.
    ''' </summary>
    Private Property Dic As New StringDictionary(Of String)

    Sub New()

    End Sub
    Sub New(file As IO.FileInfo)
        Me.New(file?.YamlHeader)
    End Sub
    Sub New([file] As FileLocation)
        Me.New([file].YamlHeader)
    End Sub
    ''' <summary>
    ''' Text that still begins with the "---" mark is a whole document, so only its header part is
    ''' parsed; each nonempty line goes through YamlMigrateLine first.
    ''' </summary>
    Sub New(header As String)
        header = header.EmptyIfNull.TrimEndWhitespaces
        If header.StartsWith(Mark) Then header = header.YamlHeader
        Dim sb As New Text.StringBuilder
        For Each item In header.Lines.SkipEmpties
            sb.AppendLine(ExtensionesDeString.YamlMigrateLine(item))
        Next
        Dic = StringDictionary(sb.ToString)
    End Sub

    ''' <summary>
    ''' Each property value is serialized to YAML text, and its key comes from YamlKeyOf using the
    ''' object's runtime type.
    ''' </summary>
    Sub New(item As IYamlConfig)
        Dim sb As New Text.StringBuilder
        For Each i In item.GetType.GetYamlSerializableProperties
            Dim value = i.Get(item).YamlSerialize()
            Dim key = YamlKeyOf(i, item.GetType)
            Dic.Add(key, value)
        Next
    End Sub

    ''' <summary>
    ''' For example, an undecorated property AllowCapitalTitle on a class whose attribute gives a
    ''' camel-case policy yields "allowCapitalTitle".
    ''' </summary>
    Private Shared Function YamlKeyOf(prop As PropertyInfo, type As Type) As String
        ' 1) NameAttribute is the master case
        Dim name = prop.GetAttribute(Of NameAttribute)
        If name IsNot Nothing Then Return name.Name

        ' 2) If the class points to a naming policy, use it
        Dim classNp As JsonNamingPolicy = type?.GetAttribute(Of JsonNamingPolicyAttribute)?.Policy
        If classNp IsNot Nothing Then Return classNp.ConvertName(prop.Name)

        ' 3) Default: same property name
        Return prop.Name
    End Function

    ''' <summary>
    ''' Normalizes a key so that lookups against the dictionary tolerate
    ''' camelCase vs snake_case differences (e.g. "allowCapitalTitle" vs
    ''' "allow_capital_title").
    ''' </summary>
    Private Shared Function NormalizedKey(key As String) As String
        ' For example, "Allow-Capital_Title" becomes "allowcapitaltitle"; spaces and other
        ' separators are not removed, so "allow capital title" would not match.
        Return key.Replace("-", "").Replace("_", "").ToLowerInvariant
    End Function

    ''' <summary>
    ''' An exact match wins; otherwise the first stored key whose normalized form matches is
    ''' returned. Returning the stored spelling lets callers update or remove that entry rather than
    ''' add a second variant.
    ''' </summary>
    Private Function FindKey(key As String) As String
        If key Is Nothing OrElse Dic Is Nothing Then Return Nothing
        If Dic.ContainsKey(key) Then Return key
        Dim normalized = NormalizedKey(key)
        Return Dic.Keys.FirstOrDefault(Function(k) NormalizedKey(k) = normalized)
    End Function

    ''' <summary>
    ''' A single-line value is written as "key: value". A multi-line value goes on the lines after
    ''' "key:", indented via Tabulado and followed by a blank line. Tabs are removed from values
    ''' first.
    ''' </summary>
    Public ReadOnly Property YamlHeader As String
        Get
            Dim sb As New StringBuilder
            For Each item In Dic
                sb.Append($"{item.Key}:")
                Dim valor = item.Value.RemoveTab
                If valor.LinesCount > 1 Then
                    'yaml nos ayuda en las lineas multiples
                    sb.AppendLine()
                    sb.AppendLine(valor.Tabulado)
                    sb.AppendLine()
                Else
                    sb.Append(" ")
                    sb.AppendLine(valor)
                End If
            Next
            Return sb.ToString.TrimEndWhitespaces
        End Get
    End Property

    ''' <summary>
    ''' For example, if "allow_capital_title" exists, calling this with "allowCapitalTitle" updates
    ''' that entry and keeps its original spelling.
    ''' </summary>
    Sub AddYamlValue(Of T)(key As String, value As T)
        Dim existing = FindKey(key)
        If existing IsNot Nothing Then
            'si existe tomar con el ya existente, sin distinguir mayusculas
            Dic.AddOrUpdate(existing, value.YamlSerialize())
        Else
            Dic.AddOrUpdate(key, value.YamlSerialize())
        End If
    End Sub

    ''' <summary>
    ''' Unknown keys, including Nothing, are ignored.
    ''' </summary>
    Sub RemoveYamlValue(key As String)
        Dim existing = FindKey(key)
        If existing IsNot Nothing Then Dic.RemoveIfExists(existing)
    End Sub

    ''' <summary>Serializa el diccionario</summary>
    Public Overrides Function ToString() As String
        Return YamlHeader.TrimEndWhitespaces
    End Function
    ''' <summary>Obtiene el valor del tipo deseado (Consulta directa)</summary>
    ''' <typeparam name="T">Tipo del valor a obtener</typeparam>
    ''' <param name="prop">Propiedad cuya clave se obtiene</param>
    Public Function GetValue(Of T)(prop As PropertyInfo, Optional defaultValue As T = Nothing) As T
        ' The key is derived with the property's ReflectedType, so a class-level naming policy
        ' applies.
        Return GetValue(Of T)(YamlKeyOf(prop, prop.ReflectedType), defaultValue)
    End Function

    Private Function GetValueOf(type As Type, key As String) As Object
        ' Calls the key-based generic GetValue with a type known only at run time; the
        ' MarkAttribute tells it apart from the PropertyInfo overload. The default is always
        ' Nothing.
        Return Me.GetType.GetMethodWithMark(NameOf(GetValue)).MakeGenericMethod(type).Invoke(Me, {key, Nothing})
    End Function

    ''' <summary>Obtiene el valor del tipo deseado (Consulta directa)</summary>
    ''' <typeparam name="T">Tipo del valor a obtener</typeparam>
    ''' <param name="key">Nombre de la clave a obtener</param>
    <MarkAttribute(NameOf(GetValue))> Public Function GetValue(Of T)(key As String, Optional defaultValue As T = Nothing) As T
        Dim realKey = FindKey(key)
        ' A missing key yields the type's default, or defaultValue converted through CreateFrom
        ' when one is given.
        If realKey Is Nothing Then
            If defaultValue Is Nothing Then Return CType(GetType(T).DefaultValue, T)
            Return CType(GetType(T).CreateFrom(defaultValue, Nothing), T)
        End If
        Dim rawValue = Dic(realKey)
        ' Unwraps Nullable so that a nullable enum target is still parsed as an enum.
        Dim valueType = If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))
        Dim enumValue As Object = Nothing
        ' If enum parsing fails, the value falls through to the general branches below.
        If valueType.IsEnum AndAlso TryParseEnum(valueType, rawValue.YamlDeserialize(Of String), enumValue) Then Return DirectCast(enumValue, T)
        ' Text starting with "[" is read as a JSON array unless a String is requested, in which
        ' case it stays raw text.
        If rawValue.StartsWith("[") And Not GetType(T) Is GetType(String) Then
            Return rawValue.JsonDeserialize(Of T)
        ElseIf rawValue.StartsWith("DIRECTORY '") And GetType(T) Is GetType(IO.DirectoryInfo) Then
            Return rawValue.SydadexDeserialize(Of T)
        ElseIf rawValue.EsEquivalente("NULL") Then
            Return CType(GetType(T).DefaultValue, T)
        Else
            Return rawValue.YamlDeserialize(Of T)
        End If
    End Function

    ''' <summary>
    ''' Resuelve un valor de texto a un valor de <paramref name="enumType"/>
    ''' de forma tolerante a guiones bajos ("A_B" == "A-B") e insensible a
    ''' mayusculas. El texto puede ser un valor
    ''' simple ("COMPRESSIONRESPONSE") o una lista separada por comas
    ''' ("NONE, XSTYLE, CSS").
    ''' </summary>
    Private Shared Function TryParseEnum(enumType As Type, text As String, ByRef result As Object) As Boolean
        ' For example, with names None, XStyle and Css, the text "none, x_style" resolves to
        ' "None, XStyle", and Enum.Parse combines them. Any unmatched part, or an empty text,
        ' returns False and leaves result untouched.
        If text Is Nothing Then Return False
        Dim names = System.Enum.GetNames(enumType)
        Dim parts = text.Split(","c, StringSplitOptions.None) _
                        .Select(Function(part) names.FirstOrDefault(
                                    Function(n) NormalizedKey(n) = NormalizedKey(part.Trim))).ToList
        If parts.Any(Function(n) n Is Nothing) Then Return False
        result = System.Enum.Parse(enumType, parts.Join(", "))
        Return True
    End Function

    ''' <summary>
    ''' Blocks whose first line has no ":" are dropped. Single-line values are trimmed, while
    ''' multi-line values keep their layout. A repeated key keeps the last value.
    ''' </summary>
    Private Function StringDictionary(header As String) As StringDictionary(Of String)
        Dim d As New StringDictionary(Of String)
        For Each texto In KeyValues(header)
            If texto.Lines.First.Contains(":") Then
                Dim key = ExtensionesDeString.YamlKey(texto)
                Dim value = texto.SecondPartSplit(":")
                If value.LinesCount = 1 Then value = value.TrimAllWhitespace
                d.AddOrUpdate(key, value)
            End If
        Next
        Return d
    End Function

    Public ReadOnly Property HeaderWithMarks As String
        Get
            ' Nothing here tells YamlAndContent to emit the content without any header.
            If Dic.Count = 0 Then Return Nothing
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Mark)
            sb.AppendLine(YamlHeader.TrimAllWhitespace)
            sb.AppendLine(Mark)
            Return sb.ToString
        End Get
    End Property

    Function YamlDeserialize(Of T)() As T
        ' T needs a constructor that InvokeConstructor can call with no arguments.
        Dim item As T = CType(GetType(T).InvokeConstructor(), T)
        Return YamlDeserializInto(Of T)(item)
    End Function

    Function YamlDeserializInto(Of T)(item As T) As T
        ' Each stored key is matched to a property by its normalized YAML key or its normalized
        ' property name, then read as that property's type. Keys with no match are skipped, and
        ' properties with no key keep their current values.
        Dim eligibles = ExtensionesDeType.GetYamlSerializableProperties(GetType(T)).ToList
        For Each key As String In Dic.Keys
            Dim normalized = NormalizedKey(key)
            Dim prop = eligibles.FirstOrDefault(Function(p) NormalizedKey(YamlKeyOf(p, GetType(T))) = normalized OrElse
                                                           NormalizedKey(p.Name) = normalized)
            If prop Is Nothing Then Continue For
            Dim valor = GetValueOf(prop.PropertyType, key)
            prop.Set(item, valor)
        Next
        Return item
    End Function

    Public Function ContainsKey(key As String) As Boolean
        Return FindKey(key) IsNot Nothing
    End Function

    Public ReadOnly Property Keys As IEnumerable(Of String)
        Get
            Return Dic.Keys
        End Get
    End Property

    ReadOnly Property CssYaml As String
        Get
            Dim lines = YamlHeader.Lines
            ' Indented lines come only from multi-line values, which have no single-line CSS form.
            ' For example, "color: red" and "margin: 0" become "color: red;margin: 0".
            If lines.Any(Function(line) line.StartsWith(" ")) Then
                Throw New NotImplementedException
            End If
            Return lines.Join(";")
        End Get
    End Property

    ReadOnly Property ToStringDictionary() As Dictionary(Of String, String)
        Get
            Dim d As New Dictionary(Of String, String)()
            For Each key In Keys
                ' Each value is decoded through GetValue rather than copied as raw YAML text.
                d.Add(key, GetValue(Of String)(key))
            Next
            Return d
        End Get
    End Property

    Sub RenameKey(oldValue As String, newValue As String)
        ' Unlike FindKey, this needs an exact match; the raw value moves to the new key unchanged.
        If Dic.ContainsKey(oldValue) Then
            Dim valor = Dic(oldValue)
            Dic.Remove(oldValue)
            Dic.Add(newValue, valor)
        End If
    End Sub


    Public Sub Interpolate(engine As EngineContext)
        For Each namevalue In Dic
            ' Only values that report an interpolation are replaced with the engine's result; keys
            ' stay the same.
            If namevalue.Value.HasInterpolation Then Dic(namevalue.Key) = namevalue.Value.Interpolate(engine)
        Next
    End Sub

    ''' <summary>
    ''' When there is a header, it comes first with a blank line after it; content has its trailing
    ''' whitespace trimmed.
    ''' </summary>
    Public Function YamlAndContent(content As String) As String
        Dim header = HeaderWithMarks
        Dim sb As New Text.StringBuilder
        If header IsNot Nothing Then
            sb.AppendLine(header)
            sb.AppendLine()
        End If
        sb.AppendLine(content.EmptyIfNull.TrimEndWhitespaces)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' A line starting with whitespace continues the current entry, and any other line starts a new
    ''' one. For example, "a: 1", "b: |", "  x", "  y", "c: 2" gives three blocks. Blank lines are
    ''' skipped, so they never split a block.
    ''' </summary>
    Private Iterator Function KeyValues(header As String) As IEnumerable(Of String)
        Dim sb As Text.StringBuilder = Nothing
        For Each line In header.Lines.SkipEmpties
            If sb Is Nothing Then
                sb = New Text.StringBuilder
                sb.AppendLine(line)
            ElseIf line.FirstOrDefault.IsWhiteSpace Then
                sb.AppendLine(line)
            Else
                Yield sb.ToString.TrimAllWhitespace
                sb = New Text.StringBuilder
                sb.AppendLine(line)
            End If
        Next
        If sb IsNot Nothing Then
            Yield sb.ToString.TrimAllWhitespace
        End If
    End Function

    Public ReadOnly Iterator Property Values As IEnumerable(Of KeyValuePair(Of String, String))
        Get
            For Each item In Dic
                ' Each value is YAML-decoded to a string, unlike the raw text held in Dic.
                Yield New KeyValuePair(Of String, String)(item.Key, item.Value.YamlDeserialize(Of String))
            Next
        End Get
    End Property

End Class
