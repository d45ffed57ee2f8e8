Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Text helpers used all over the language: lines and indentation, identifiers and their
''' brackets ("corchetes"), quotes ("comillas"), conversions and hashes.
''' </summary>
Partial Public Module ExtensionesDeString

#Region "Nulos y vacíos"

    <Extension> Public Function IsNullOrEmpty(s As String) As Boolean
        Return String.IsNullOrEmpty(s)
    End Function

    <Extension> Public Function IsNotNullOrEmpty(s As String) As Boolean
        Return Not String.IsNullOrEmpty(s)
    End Function

    <Extension> Public Function NotIsNullOrEmpty(s As String) As Boolean
        Return Not String.IsNullOrEmpty(s)
    End Function

    <Extension> Public Function IsEmpty(s As String) As Boolean
        Return String.IsNullOrEmpty(s)
    End Function

    <Extension> Public Function IsNullOrEmptyOrSpaces(s As String) As Boolean
        Return String.IsNullOrWhiteSpace(s)
    End Function

    <Extension> Public Function IsWhitespaceLine(s As String) As Boolean
        Return String.IsNullOrWhiteSpace(s)
    End Function

    ''' <summary>Nothing for an empty text, the text otherwise.</summary>
    <Extension> Public Function NullIfEmpty(s As String) As String
        Return If(String.IsNullOrEmpty(s), Nothing, s)
    End Function

    <Extension> Public Function EmptyStringIfNull(s As String) As String
        Return If(s, String.Empty)
    End Function

#End Region

#Region "Comparación"

    ''' <summary>Equal ignoring case; two Nothing are equal.</summary>
    <Extension> Public Function EsIgualA(s As String, other As String) As Boolean
        If s Is Nothing OrElse other Is Nothing Then Return s Is other
        Return String.Equals(s, other, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The same name ignoring case, surrounding spaces and the brackets or quotes around each
    ''' dotted part: "[dbo].[Tabla]" is equivalent to "dbo.tabla".
    ''' </summary>
    <Extension> Public Function EsEquivalente(s As String, other As String) As Boolean
        If s Is Nothing OrElse other Is Nothing Then Return s Is other
        Return String.Equals(s.Trim.Desencorcheta, other.Trim.Desencorcheta, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>With one argument, whether the text holds any of its characters; with several, any of them as a substring.</summary>
    <Extension> Public Function ContainsAny(s As String, chars As String) As Boolean
        If s Is Nothing OrElse chars Is Nothing Then Return False
        Return s.IndexOfAny(chars.ToCharArray) >= 0
    End Function

    <Extension> Public Function ContainsAny(s As String, ParamArray words As String()) As Boolean
        If s Is Nothing Then Return False
        Return words.Any(Function(w) w IsNot Nothing AndAlso s.Contains(w))
    End Function

    <Extension> Public Function ReplaceCaseInsensitive(s As String, oldValue As String, newValue As String) As String
        If s Is Nothing OrElse String.IsNullOrEmpty(oldValue) Then Return s
        Return Regex.Replace(s, Regex.Escape(oldValue), newValue.EmptyIfNull.Replace("$", "$$"), RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Puts each replacement's Value in place of its Key (ignoring case).</summary>
    <Extension> Public Function Replace(s As String, replacements As IEnumerable(Of IReplacement)) As String
        If s Is Nothing OrElse replacements Is Nothing Then Return s
        For Each r In replacements
            If Not String.IsNullOrEmpty(r.Key) Then s = s.ReplaceCaseInsensitive(r.Key, r.Value)
        Next
        Return s
    End Function

    <Extension> Public Function Replace(s As String, context As ISharedContext) As String
        Return s.Replace(context?.Replacements)
    End Function

#End Region

#Region "Líneas y tabulación"

    ''' <summary>The lines of a text (CRLF, LF or CR); none for Nothing.</summary>
    <Extension> Public Function Lineas(s As String) As List(Of String)
        If s Is Nothing Then Return New List(Of String)
        Return s.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(vbLf(0)).ToList
    End Function

    <Extension> Public Function Lines(s As String) As List(Of String)
        Return s.Lineas
    End Function

    <Extension> Public Function LinesCount(s As String) As Integer
        Return s.Lineas.Count
    End Function

    <Extension> Public Function HasMultipleLines(s As String) As Boolean
        Return s.Lineas.Count > 1
    End Function

    ''' <summary>The lines with their trailing spaces removed, and without the empty lines at the end.</summary>
    <Extension> Public Function TrimmedEndLines(s As String) As List(Of String)
        Dim l = s.Lineas.Select(Function(x) x.TrimEnd).ToList
        Do While l.Count > 0 AndAlso l.Last.Length = 0
            l.RemoveAt(l.Count - 1)
        Loop
        Return l
    End Function

    ''' <summary>Each line (trailing blanks and empty end lines removed) indented by one tab, or by the given text.</summary>
    ' Friend, as EnUnaLinea and ToSydadexConsulta: ValmeZo.ExtensionesDeString holds the public ones (two public copies made the calls ambiguous in the layers that import both).
    <Extension> Friend Function Tabulado(s As String, Optional tabulacion As String = vbTab) As String
        If s Is Nothing Then Return Nothing
        Return String.Join(vbCrLf, s.TrimmedEndLines.Select(Function(line) tabulacion & line))
    End Function

    ''' <summary>Each line indented by one tab, keeping the text otherwise as it is.</summary>
    <Extension> Public Function TabuladoTalCual(s As String, Optional tabulacion As String = vbTab) As String
        If s Is Nothing Then Return Nothing
        Return String.Join(vbCrLf, s.Lineas.Select(Function(line) tabulacion & line))
    End Function

    ''' <summary>The prefix followed by the text, its next lines aligned under the first one.</summary>
    <Extension> Public Function AgregaTabulado(prefix As String, text As String) As String
        Dim l = text.Lineas
        If l.Count = 0 Then Return prefix
        Dim margin = New String(" "c, prefix.EmptyIfNull.Length)
        Return prefix & l.First & String.Concat(l.Skip(1).Select(Function(x) vbCrLf & margin & x))
    End Function

    ''' <summary>The text in one line: its lines trimmed and joined by one space, empty ones left out.</summary>
    <Extension> Friend Function EnUnaLinea(s As String) As String
        If s Is Nothing Then Return Nothing
        Return String.Join(" ", s.Lineas.Select(Function(l) l.Trim).Where(Function(l) l.Length > 0))
    End Function

    <Extension> Public Function InOneLine(s As String) As String
        Return s.EnUnaLinea
    End Function

    <Extension> Public Function AddLine(s As String, line As String) As String
        Return s & vbCrLf & line
    End Function

    <Extension> Public Function TrimCrLf(s As String) As String
        If s Is Nothing Then Return Nothing
        Return s.Trim(vbCr(0), vbLf(0))
    End Function

    <Extension> Public Function TrimAllWhitespace(s As String) As String
        If s Is Nothing Then Return Nothing
        Return s.Trim
    End Function

    <Extension> Public Function TrimEndWhitespaces(s As String) As String
        If s Is Nothing Then Return Nothing
        Return s.TrimEnd
    End Function

    <Extension> Public Function TrimStartWhitespaces(s As String) As String
        If s Is Nothing Then Return Nothing
        Return s.TrimStart
    End Function

    ''' <summary>Runs of spaces become one separator; spaces at the ends go.</summary>
    <Extension> Public Function RemoveDoubleSpaces(s As String, Optional separator As String = " ") As String
        If s Is Nothing Then Return Nothing
        Return String.Join(separator, s.Split(" "c).Where(Function(p) p.Length > 0))
    End Function

    ''' <summary>Removes a YAML header: a first "---" line (blank lines before it skipped) up to the next "---" line.</summary>
    <Extension> Public Function RemoveYamlHeader(s As String) As String
        If s Is Nothing Then Return Nothing
        Dim l = s.Lineas
        Dim i = 0
        Do While i < l.Count AndAlso l(i).Trim.Length = 0
            i += 1
        Loop
        If i >= l.Count OrElse l(i).Trim <> "---" Then Return s
        Dim j = i + 1
        Do While j < l.Count AndAlso l(j).Trim <> "---"
            j += 1
        Loop
        Return String.Join(vbCrLf, l.Skip(j + 1))
    End Function

#End Region

#Region "Subcadenas"

    <Extension> Public Function Left(s As String, length As Integer) As String
        If s Is Nothing Then Return Nothing
        Return s.Substring(0, Math.Max(0, Math.Min(length, s.Length)))
    End Function

    <Extension> Public Function Right(s As String, length As Integer) As String
        If s Is Nothing Then Return Nothing
        Dim n = Math.Max(0, Math.Min(length, s.Length))
        Return s.Substring(s.Length - n)
    End Function

    ''' <summary>The text after the first occurrence of the character (the whole text without it).</summary>
    <Extension> Public Function CutLeft(s As String, c As Char) As String
        If s Is Nothing Then Return Nothing
        Dim i = s.IndexOf(c)
        Return If(i < 0, s, s.Substring(i + 1))
    End Function

    ''' <summary>The text before the last occurrence of the character (the whole text without it).</summary>
    <Extension> Public Function CutRight(s As String, c As Char) As String
        If s Is Nothing Then Return Nothing
        Dim i = s.LastIndexOf(c)
        Return If(i < 0, s, s.Substring(0, i))
    End Function

    ''' <summary>Removes every one of the given characters.</summary>
    <Extension> Public Function RemoveChars(s As String, chars As String) As String
        If s Is Nothing Then Return Nothing
        Return New String(s.Where(Function(c) Not chars.Contains(c)).ToArray)
    End Function

    <Extension> Public Function Supress(s As String, chars As String) As String
        Return s.RemoveChars(chars)
    End Function

    ''' <summary>Removes the GUIDs (with or without dashes, and a separator before them) from a name.</summary>
    <Extension> Public Function SinGuids(s As String) As String
        If s Is Nothing Then Return Nothing
        Return Regex.Replace(s, "[_\-\s]?[0-9a-fA-F]{8}-?[0-9a-fA-F]{4}-?[0-9a-fA-F]{4}-?[0-9a-fA-F]{4}-?[0-9a-fA-F]{12}", "")
    End Function

    ''' <summary>The parts of a path split on both kinds of slash, empty ones left out.</summary>
    <Extension> Public Function SplitSlashes(s As String) As List(Of String)
        If s Is Nothing Then Return New List(Of String)
        Return s.Split({"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries).ToList
    End Function

    <Extension> Public Function PathParts(s As String) As List(Of String)
        Return s.SplitSlashes
    End Function

    ''' <summary>A plain file name: no folder, no wildcard.</summary>
    <Extension> Public Function IsRelativeFileNameOk(s As String) As Boolean
        Return Not String.IsNullOrWhiteSpace(s) AndAlso s.IndexOfAny({"*"c, "?"c, "\"c, "/"c, ":"c}) < 0
    End Function

#End Region

#Region "Corchetes"

    Private ReadOnly RegularIdentifier As New Regex("^[@#]{0,2}[\p{L}_][\p{L}\p{Nd}_@#$]*$", RegexOptions.Compiled)

    ''' <summary>Whether the text is one identifier inside [brackets], `backticks` or "double quotes".</summary>
    Private Function IsQuotedIdentifier(s As String) As Boolean
        If s Is Nothing OrElse s.Length < 2 Then Return False
        Return (s.StartsWith("[") AndAlso s.EndsWith("]")) OrElse
               (s.StartsWith("`") AndAlso s.EndsWith("`")) OrElse
               (s.StartsWith("""") AndAlso s.EndsWith(""""))
    End Function

    <Extension> Public Function HasBrackets(s As String) As Boolean
        Return s IsNot Nothing AndAlso (s.Contains("[") OrElse s.Contains("]"))
    End Function

    ''' <summary>The name quoted for the dialect: [name] (SQL Server, Access), `name` (MySql), "name" (the others).</summary>
    <Extension> Public Function Encorcheta(s As String, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        If s Is Nothing Then Return Nothing
        If dialect.EncorchetaConCorchetes Then Return "[" & s.Replace("]", "]]") & "]"
        If dialect.EncorchetaComoMySql Then Return "`" & s.Replace("`", "``") & "`"
        Return """" & s.Replace("""", """""") & """"
    End Function

    <Extension> Friend Function Encorcheta(s As String, config As Config) As String
        Return s.Encorcheta(config.ActualDialect)
    End Function

    ''' <summary>
    ''' The name as the dialect needs it: quoted when it is not a regular identifier (spaces,
    ''' symbols, a leading digit) or when it is a reserved word; left as it is otherwise. A name
    ''' that is already quoted is quoted again the dialect's way.
    ''' </summary>
    <Extension> Public Function EncorchetaSiToca(s As String, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        If String.IsNullOrEmpty(s) OrElse s = "*" Then Return s
        If IsQuotedIdentifier(s) Then Return s.SinCorchetes.Encorcheta(dialect)
        If RegularIdentifier.IsMatch(s) AndAlso (s.StartsWith("@") OrElse Not Language.WordsThatNeedsBrackets.ContainsKey(s)) Then Return s
        Return s.Encorcheta(dialect)
    End Function

    <Extension> Friend Function EncorchetaSiToca(s As String, config As Config) As String
        Return s.EncorchetaSiToca(config.ActualDialect)
    End Function

    ''' <summary>An alias quoted when needed, the same way as a name.</summary>
    <Extension> Public Function EncorchetaAliasSiToca(s As String, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        If s IsNot Nothing AndAlso s.Length >= 2 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'") Then s = s.QuitaComillas.Replace("''", "'")
        Return s.EncorchetaSiToca(dialect)
    End Function

    ''' <summary>Each dotted part of a qualified name quoted when needed: dbo.[my table].</summary>
    <Extension> Public Function EncorchetaConsiderandoPuntos(s As String, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        If s Is Nothing Then Return Nothing
        Return String.Join(".", s.DividePorPuntosConsiderandoCorchetes.Select(Function(p) p.EncorchetaSiToca(dialect)))
    End Function

    <Extension> Public Function EncorchetaElementosSiToca(items As IEnumerable(Of String), Optional dialect As SqlDialect = SqlDialect.SQLServer) As IEnumerable(Of String)
        Return items.Select(Function(i) i.EncorchetaSiToca(dialect)).ToList
    End Function

    ''' <summary>One identifier without the brackets or quotes around it.</summary>
    <Extension> Public Function SinCorchetes(s As String) As String
        If Not IsQuotedIdentifier(s) Then Return s
        Dim closer = s.Last
        Return s.Substring(1, s.Length - 2).Replace(closer & closer, closer)
    End Function

    ''' <summary>A qualified name with the brackets or quotes of each dotted part removed.</summary>
    <Extension> Public Function Desencorcheta(s As String, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        If s Is Nothing Then Return Nothing
        Return String.Join(".", s.DividePorPuntosConsiderandoCorchetes.Select(Function(p) p.SinCorchetes))
    End Function

    ''' <summary>Splits "db.[my.schema].table" on the dots outside brackets and quotes, keeping them.</summary>
    <Extension> Public Function DividePorPuntosConsiderandoCorchetes(s As String) As String()
        Dim parts As New List(Of String)
        If s Is Nothing Then Return parts.ToArray
        Dim sb As New StringBuilder
        Dim closer As Char? = Nothing
        For Each c In s
            If closer.HasValue Then
                sb.Append(c)
                If c = closer.Value Then closer = Nothing
            ElseIf c = "["c Then
                sb.Append(c) : closer = "]"c
            ElseIf c = """"c OrElse c = "`"c Then
                sb.Append(c) : closer = c
            ElseIf c = "."c Then
                parts.Add(sb.ToString) : sb.Clear()
            Else
                sb.Append(c)
            End If
        Next
        parts.Add(sb.ToString)
        Return parts.ToArray
    End Function

#End Region

#Region "Comillas"

    ''' <summary>A SQL string literal: 'it''s'.</summary>
    <Extension> Public Function EntrecomillaSimple(s As String) As String
        If s Is Nothing Then Return Nothing
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    <Extension> Public Function EntreComilla(s As String) As String
        Return s.EntrecomillaSimple
    End Function

    <Extension> Public Function EntrecomillaDoble(s As String) As String
        If s Is Nothing Then Return Nothing
        Return """" & s.Replace("""", """""") & """"
    End Function

    <Extension> Public Function Entreparentesis(s As String) As String
        Return "(" & s & ")"
    End Function

    <Extension> Public Function Entreparentesis(items As IEnumerable(Of String)) As String
        Return "(" & String.Join(", ", items) & ")"
    End Function

    ''' <summary>Wraps in parentheses an operand that is not a single term.</summary>
    <Extension> Public Function AddParhentesisIfNeeded(s As String) As String
        If s Is Nothing Then Return Nothing
        Dim t = s.Trim
        If t.StartsWith("(") AndAlso t.EndsWith(")") Then Return t
        If RegularIdentifier.IsMatch(t) OrElse IsQuotedIdentifier(t) OrElse Maths.IsNumeric(t) OrElse
           (t.StartsWith("'") AndAlso t.EndsWith("'") AndAlso t.Length >= 2) Then Return t
        Return "(" & t & ")"
    End Function

    ''' <summary>Removes the first and last characters when they are matching quotes (no unescaping).</summary>
    <Extension> Public Function QuitaComillas(s As String) As String
        If s Is Nothing OrElse s.Length < 2 Then Return s
        If (s.StartsWith("'") AndAlso s.EndsWith("'")) OrElse (s.StartsWith("""") AndAlso s.EndsWith("""")) OrElse (s.StartsWith("`") AndAlso s.EndsWith("`")) Then Return s.Substring(1, s.Length - 2)
        Return s
    End Function

    ''' <summary>A quoted value without its quotes, doubled quotes inside made single (a CSV cell "a ""b""" gives a "b").</summary>
    <Extension> Public Function SinComillas(s As String) As String
        If s Is Nothing OrElse s.Length < 2 Then Return s
        Dim q = s(0)
        If (q = """"c OrElse q = "'"c) AndAlso s.EndsWith(q) Then Return s.Substring(1, s.Length - 2).Replace(q & q, q)
        Return s
    End Function

    ''' <summary>
    ''' The text of a string literal once its quotes are gone. Literals hold their text as it is
    ''' (line breaks included) except the doubled quote, which the caller collapses.
    ''' </summary>
    <Extension> Public Function Decode(s As String) As String
        Return s
    End Function

    ''' <summary>Splits a CSV line on the separator, except inside quotes (double quotes unless others are given); the cells keep their quotes.</summary>
    <Extension> Public Function SplitConsiderandoComillas(s As String, separator As String, Optional quotes As String = """") As String()
        If s Is Nothing Then Return {}
        Dim cells As New List(Of String)
        Dim sb As New StringBuilder
        Dim inQuotes = False
        Dim i = 0
        Do While i < s.Length
            Dim c = s(i)
            If quotes.Contains(c) Then
                inQuotes = Not inQuotes
                sb.Append(c)
            ElseIf Not inQuotes AndAlso String.CompareOrdinal(s, i, separator, 0, separator.Length) = 0 Then
                cells.Add(sb.ToString) : sb.Clear()
                i += separator.Length
                Continue Do
            Else
                sb.Append(c)
            End If
            i += 1
        Loop
        cells.Add(sb.ToString)
        Return cells.ToArray
    End Function

    ''' <summary>A value for a connection string: quoted when it holds ; = or quotes.</summary>
    <Extension> Public Function EncodeForConnectionString(s As String) As String
        If s Is Nothing Then Return Nothing
        If s.IndexOfAny({";"c, "="c, "'"c, """"c}) < 0 AndAlso s.Trim = s Then Return s
        If Not s.Contains("""") Then Return """" & s & """"
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ''' <summary>A character that the text does not hold (searched from the private use area).</summary>
    <Extension> Public Function UnusedChar(s As String) As Char
        Dim c = &HE000
        Do While s.EmptyIfNull.Contains(ChrW(c))
            c += 1
        Loop
        Return ChrW(c)
    End Function

#End Region

#Region "Caracteres"

    ''' <summary>A control character other than tab, CR and LF.</summary>
    <Extension> Public Function IsLowChar(c As Char) As Boolean
        Return AscW(c) < 32 AndAlso c <> vbTab(0) AndAlso c <> vbCr(0) AndAlso c <> vbLf(0)
    End Function

    ''' <summary>A surrogate, private use or special character (U+D800 and above).</summary>
    <Extension> Public Function IsVeryHighChar(c As Char) As Boolean
        Return AscW(c) < 0 OrElse AscW(c) >= &HD800
    End Function

    <Extension> Public Function Concat(chars As IEnumerable(Of Char)) As String
        Return New String(chars.ToArray)
    End Function

    ''' <summary>How many characters are not among CoreModule.NormalChars.</summary>
    <Extension> Public Function NotNormalCharsCount(s As String) As Integer
        If s Is Nothing Then Return 0
        Dim normal = CoreModule.NormalChars
        Return s.Count(Function(c) Not normal.Contains(c))
    End Function

    ''' <summary>The text without control and very high characters (CoreModule.InvalidChars).</summary>
    <Extension> Public Function RemoveWeirdChars(s As String) As String
        If s Is Nothing Then Return Nothing
        Dim invalid = CoreModule.InvalidChars
        Return New String(s.Where(Function(c) Not invalid.Contains(c)).ToArray)
    End Function

    ''' <summary>A name fit for a URL: lowercase letters and digits without accents, other runs of characters as "-".</summary>
    <Extension> Public Function NiceUrlName(s As String) As String
        If s Is Nothing Then Return Nothing
        Dim normalized = s.Normalize(NormalizationForm.FormD)
        Dim sb As New StringBuilder
        For Each c In normalized
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(c) = Globalization.UnicodeCategory.NonSpacingMark Then Continue For
            If Char.IsLetterOrDigit(c) Then
                sb.Append(Char.ToLowerInvariant(c))
            ElseIf sb.Length > 0 AndAlso sb(sb.Length - 1) <> "-"c Then
                sb.Append("-"c)
            End If
        Next
        Return sb.ToString.TrimEnd("-"c)
    End Function

#End Region

#Region "Conversiones"

    Private ReadOnly Invariant As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    <Extension> Public Function ToInteger(s As String) As Integer
        Return Integer.Parse(s.Trim, Globalization.NumberStyles.Integer, Invariant)
    End Function

    <Extension> Public Function ToDouble(s As String) As Double
        Return Double.Parse(s.Trim, Globalization.NumberStyles.Float, Invariant)
    End Function

    ''' <summary>A number of any type, or a text in the invariant culture, as Double.</summary>
    Public Function ToDouble(value As Object) As Double
        If TypeOf value Is String Then Return CStr(value).ToDouble
        Return Convert.ToDouble(value, Invariant)
    End Function

    Private ReadOnly DateFormats As String() = {"yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm", "yyyy-MM-dd HH:mm", "yyyyMMdd"}

    ''' <summary>An ISO date (with or without time) or any date the invariant culture reads.</summary>
    <Extension> Public Function ToDate(s As String) As Date
        Dim t = s.Trim
        Dim d As Date
        If Date.TryParseExact(t, DateFormats, Invariant, Globalization.DateTimeStyles.None, d) Then Return d
        Return Date.Parse(t, Invariant, Globalization.DateTimeStyles.RoundtripKind)
    End Function

    <Extension> Public Function ToDatetimeOffset(s As String) As DateTimeOffset
        Return DateTimeOffset.Parse(s.Trim, Invariant)
    End Function

    ''' <summary>The enum member named (or described) by the text, ignoring case; the default for an empty text.</summary>
    <Extension> Public Function ToEnum(s As String, enumType As Type, defaultValue As Object) As Object
        If String.IsNullOrWhiteSpace(s) Then Return defaultValue
        Dim t = s.Trim
        For Each v As [Enum] In [Enum].GetValues(enumType)
            If v.ToString.EsIgualA(t) OrElse v.DescriptionAttribute.EsIgualA(t) Then Return v
        Next
        Return [Enum].Parse(enumType, t, True)
    End Function

    <Extension> Public Function ToEnum(Of T)(s As String) As T
        Return CType(s.ToEnum(GetType(T), Nothing), T)
    End Function

    ''' <summary>The enum member the text names, or the default when it is empty or names none.</summary>
    <Extension> Public Function ToEnum(Of T)(s As String, defaultValue As T) As T
        If String.IsNullOrWhiteSpace(s) Then Return defaultValue
        Dim text = s.Trim
        For Each v As [Enum] In [Enum].GetValues(GetType(T))
            If v.ToString.EsIgualA(text) OrElse v.DescriptionAttribute.EsIgualA(text) Then Return CType(CObj(v), T)
        Next
        Return defaultValue
    End Function

    ''' <summary>"0x1F" (or "1F") as a number.</summary>
    <Extension> Public Function HexToInteger(s As String) As Object
        Dim t = s.Trim
        If t.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then t = t.Substring(2)
        Dim l = Convert.ToInt64(t, 16)
        If l >= Integer.MinValue AndAlso l <= Integer.MaxValue Then Return CInt(l)
        Return l
    End Function

    ''' <summary>The bytes written as hexadecimal digits ("0x" optional).</summary>
    <Extension> Public Function HexToByteArray(s As String) As Byte()
        Dim t = s.Trim
        If t.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then t = t.Substring(2)
        Return Convert.FromHexString(t)
    End Function

    <Extension> Public Function ToByteArray(s As String) As Byte()
        Return s.HexToByteArray
    End Function

    <Extension> Public Function DecodeBytesBase64(s As String) As Byte()
        Return Convert.FromBase64String(s)
    End Function

    ''' <summary>The address: absolute when it is one (a local path too), else relative (a link of a page: "page2.html").</summary>
    <Extension> Public Function ToUri(s As String) As Uri
        Dim absolute As Uri = Nothing
        If Uri.TryCreate(s, UriKind.Absolute, absolute) Then Return absolute
        Return New Uri(s, UriKind.Relative)
    End Function

    ''' <summary>An absolute http, https or ftp address.</summary>
    <Extension> Public Function IsValidAbsoluteUri(s As String) As Boolean
        Dim u As Uri = Nothing
        Return Uri.TryCreate(s, UriKind.Absolute, u) AndAlso {"http", "https", "ftp"}.Contains(u.Scheme)
    End Function

    <Extension> Public Function ToXml(s As String) As XDocument
        Return XDocument.Parse(s)
    End Function

#End Region

#Region "Hash"

    Private Function ToHex(bytes As Byte()) As String
        Return Convert.ToHexString(bytes).ToLowerInvariant
    End Function

    <Extension> Public Function MD5(s As String) As String
        Return ToHex(Security.Cryptography.MD5.HashData(Encoding.UTF8.GetBytes(s.EmptyIfNull)))
    End Function

    <Extension> Public Function SHA1(s As String) As String
        Return ToHex(Security.Cryptography.SHA1.HashData(Encoding.UTF8.GetBytes(s.EmptyIfNull)))
    End Function

    <Extension> Public Function SHA256(s As String) As String
        Return ToHex(Security.Cryptography.SHA256.HashData(Encoding.UTF8.GetBytes(s.EmptyIfNull)))
    End Function

#End Region

#Region "Cifrado"

    ''' <summary>The text encrypted with the password (the default key for Nothing), as Base64.</summary>
    <Extension> Public Function Encrypt(s As String, Optional password As String = Nothing) As String
        Return Encryption.Encrypt(s, password)
    End Function

    <Extension> Public Function Decrypt(s As String, Optional password As String = Nothing) As String
        Return Encryption.Decrypt(s, password)
    End Function

#End Region

End Module
