Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

' Core helpers the ValmeZo files call on .NET types and that no part declares: written from their callers.

Partial Public Module ExtensionesDeString

    ''' <summary>"/a/b/" gives "a/b/".</summary>
    <Extension> Public Function TrimStartingSlash(path As String) As String
        Return path?.TrimStart("/"c, "\"c)
    End Function

    ''' <summary>"/a/b/" gives "/a/b".</summary>
    <Extension> Public Function TrimFinalSlash(path As String) As String
        Return path?.TrimEnd("/"c, "\"c)
    End Function

    ''' <summary>"/a/b/" gives "a/b".</summary>
    <Extension> Public Function TrimSlashes(path As String) As String
        Return path?.Trim("/"c, "\"c)
    End Function

    ''' <summary>Backslashes become slashes: "a\b" gives "a/b".</summary>
    <Extension> Public Function ToWebSlashes(path As String) As String
        Return path?.Replace("\"c, "/"c)
    End Function

    <Extension> Public Function AddCrLf(text As String) As String
        Return text & vbCrLf
    End Function

    ''' <summary>"[" text "]": a javascript array of the joined items, or a bracketed sql name.</summary>
    <Extension> Public Function AddBrackets(text As String) As String
        Return "[" & text & "]"
    End Function

    ''' <summary>What follows the first separator: "https://x".SecondPartSplit(":") gives "//x". Nothing when the separator is absent.</summary>
    <Extension> Public Function SecondPartSplit(text As String, separator As String) As String
        If text Is Nothing Then Return Nothing
        Dim i = text.IndexOf(separator, StringComparison.Ordinal)
        If i < 0 Then Return Nothing
        Return text.Substring(i + separator.Length)
    End Function

    ''' <summary>String.Format with the text as the format.</summary>
    <Extension> Public Function ToFormatDotNet(format As String, ParamArray args() As Object) As String
        Return String.Format(format, args)
    End Function

    ''' <summary>String.Format with the text as the format.</summary>
    <Extension> Public Function Inject(format As String, ParamArray args() As Object) As String
        Return String.Format(format, args)
    End Function

    ''' <summary>A path that is neither fully qualified (drive or root) nor an address with a scheme ("https://...").</summary>
    <Extension> Public Function IsAbsolutePath(path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        Return IO.Path.IsPathFullyQualified(path) OrElse Regex.IsMatch(path, "^[a-zA-Z][a-zA-Z0-9+.\-]+://")
    End Function

    <Extension> Public Function IsRelativePath(path As String) As Boolean
        Return Not path.IsAbsolutePath
    End Function

    ''' <summary>The spaces and tabs that start the line.</summary>
    <Extension> Public Function Identation(line As String) As String
        If line Is Nothing Then Return String.Empty
        Return line.Substring(0, line.Length - line.TrimStart(" "c, vbTab(0)).Length)
    End Function

    ''' <summary>"MyPropertyName" gives "my_property_name".</summary>
    <Extension> Public Function ToSnakeCase(name As String) As String
        If String.IsNullOrEmpty(name) Then Return name
        Return Regex.Replace(Regex.Replace(name, "([a-z0-9])([A-Z])", "$1_$2"), "([A-Z]+)([A-Z][a-z])", "$1_$2").ToLowerInvariant
    End Function

    <Extension> Public Function ReplaceRegEx(text As String, pattern As String, evaluator As MatchEvaluator, Optional options As RegexOptions = RegexOptions.None) As String
        Return Regex.Replace(text, pattern, evaluator, options)
    End Function

    ''' <summary>Only the letters a-z, A-Z and the digits.</summary>
    <Extension> Public Function OnlyBase62Chars(text As String) As String
        If text Is Nothing Then Return Nothing
        Return New String(text.Where(Function(c) (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "0"c AndAlso c <= "9"c)).ToArray)
    End Function

    ''' <summary>1-based position of the text searched for, 0 when absent (as InStr).</summary>
    <Extension> Public Function FindString(text As String, search As String) As Integer
        Return InStr(text, search)
    End Function

    <Extension> Public Function ToStream(text As String) As Stream
        Return New MemoryStream(System.Text.Encoding.UTF8.GetBytes(If(text, String.Empty)))
    End Function

    ''' <summary>"Canción" gives "Cancion": the letters without their diacritics.</summary>
    <Extension> Public Function RemoveAccents(text As String) As String
        If text Is Nothing Then Return Nothing
        Dim decomposed = text.Normalize(System.Text.NormalizationForm.FormD)
        Return New String(decomposed.Where(Function(c) Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark).ToArray).Normalize(System.Text.NormalizationForm.FormC)
    End Function

    ''' <summary>The character's code.</summary>
    <Extension> Public Function Ascii(c As Char) As Integer
        Return AscW(c)
    End Function

    ''' <summary>An absolute address; throws when the text is not one (TryToAbsoluteUri gives Nothing then).</summary>
    <Extension> Public Function ToAbsoluteUri(absoluteUri As String) As Uri
        Return New Uri(absoluteUri, UriKind.Absolute)
    End Function

    ''' <summary>Slashes become backslashes: "a/b" gives "a\b".</summary>
    <Extension> Public Function ReplaceWebSlashesForWindowSlashes(path As String) As String
        Return path?.Replace("/"c, "\"c)
    End Function

    ''' <summary>A file name with none of the characters a file name may not hold.</summary>
    <Extension> Public Function IsValidFileName(name As String) As Boolean
        Return Not String.IsNullOrWhiteSpace(name) AndAlso name.IndexOfAny(IO.Path.GetInvalidFileNameChars) < 0
    End Function

    ''' <summary>A path whose folder part has no invalid path character and whose file name is valid.</summary>
    <Extension> Public Function IsValidFileFullName(path As String) As Boolean
        If String.IsNullOrWhiteSpace(path) OrElse path.IndexOfAny(IO.Path.GetInvalidPathChars) >= 0 Then Return False
        Return IO.Path.GetFileName(path).IsValidFileName
    End Function

    ''' <summary>The UTF-8 bytes of the text in base 64.</summary>
    <Extension> Public Function EncodeBase64(text As String) As String
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text))
    End Function

    <Extension> Public Function DecodeBase64(base64 As String) As String
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(base64))
    End Function

    ''' <summary>A word starting with "#"; with a list given, only those of the list (without the "#").</summary>
    <Extension> Public Function IsHashtag(word As String, Optional hashtags As IEnumerable(Of String) = Nothing) As Boolean
        If word Is Nothing OrElse Not word.StartsWith("#") OrElse word.Length < 2 Then Return False
        Return hashtags Is Nothing OrElse hashtags.Any(Function(h) String.Equals(h.TrimStart("#"c), word.Substring(1), StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The number as culture-neutral text ("1234.5").</summary>
    <Extension> Public Function ToNeutralFormat(number As Double) As String
        Return number.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    <Extension> Public Function ToNeutralFormat(number As Decimal) As String
        Return number.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Module

Partial Public Module ExtensionesDeDate

    ''' <summary>The date without its time of day.</summary>
    <Extension> Public Function TruncateTime(d As Date) As Date
        Return d.Date
    End Function

    <Extension> Public Function TruncateMiliseconds(d As Date) As Date
        Return New Date(d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second, d.Kind)
    End Function

    <Extension> Public Function ToYYYYMMDD(d As Date) As String
        Return d.ToString("yyyyMMdd")
    End Function

    <Extension> Public Function ToYYYYMM(d As Date) As String
        Return d.ToString("yyyyMM")
    End Function

    ''' <summary>Culture-neutral text of the date and time ("2024-01-31 14:07:09").</summary>
    <Extension> Public Function NeutralDate(d As Date) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

End Module

Partial Public Module ExtensionesDeInteger

    <Extension> Public Function MiliseconsToTimeSpan(ms As Integer) As TimeSpan
        Return TimeSpan.FromMilliseconds(ms)
    End Function

    <Extension> Public Function SecondsToTimeSpan(seconds As Integer) As TimeSpan
        Return TimeSpan.FromSeconds(seconds)
    End Function

    <Extension> Public Function MinutesToTimeSpan(minutes As Integer) As TimeSpan
        Return TimeSpan.FromMinutes(minutes)
    End Function

    <Extension> Public Function ToInt(number As Double) As Integer
        Return CInt(number)
    End Function

    ''' <summary>The first four bytes as an integer (missing ones are 0).</summary>
    <Extension> Public Function ToInteger(bytes As Byte()) As Integer
        Dim b(3) As Byte
        Array.Copy(bytes, b, Math.Min(4, bytes.Length))
        Return BitConverter.ToInt32(b, 0)
    End Function

    ''' <summary>A big-endian row version (8 bytes, as the database returns it) as a number.</summary>
    <Extension> Public Function ToLong(bytes As Byte()) As Long
        Dim b = bytes.Reverse.ToArray
        If BitConverter.IsLittleEndian Then Return BitConverter.ToInt64(b.Concat(New Byte(7) {}).Take(8).ToArray, 0)
        Return BitConverter.ToInt64(bytes, 0)
    End Function

End Module

Partial Public Module ExtensionesDeEnumerable

    <Extension> Public Function IsNotNullOrEmpty(Of T)(items As IEnumerable(Of T)) As Boolean
        Return items IsNot Nothing AndAlso items.Any
    End Function

    <Extension> Public Function ConcatOne(Of T)(items As IEnumerable(Of T), item As T) As IEnumerable(Of T)
        Return items.Concat({item})
    End Function

    ''' <summary>A table of one row: one column per value, named Column1, Column2...</summary>
    <Extension> Public Function ToSingleRowDataTable(Of T)(values As T()) As DataTable
        Dim dt As New DataTable
        For i = 0 To values.Length - 1
            Dim v As Object = values(i)
            dt.Columns.Add($"Column{i + 1}", If(v Is Nothing, GetType(T), v.GetType))
        Next
        dt.Rows.Add(values.Cast(Of Object).ToArray)
        Return dt
    End Function

End Module

Public Module ExtensionesDeStringBuilder

    ''' <summary>The text, a line of hyphens as long as it under it, then a line break.</summary>
    <Extension> Public Sub AppendLineUnderlined(sb As Text.StringBuilder, text As String)
        sb.AppendLine(text.Underlined)
    End Sub

    ''' <summary>The text and an empty line after it.</summary>
    <Extension> Public Sub AppendParagraph(sb As Text.StringBuilder, text As String)
        sb.AppendLine(text)
        sb.AppendLine()
    End Sub

End Module

Partial Public Module ExtensionesDeDataTable

    <Extension> Public Function ColumnNames(dt As DataTable) As IEnumerable(Of String)
        Return dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList
    End Function

    <Extension> Public Function ContainsColumn(dt As DataTable, name As String) As Boolean
        Return dt IsNot Nothing AndAlso dt.Columns.Contains(name)
    End Function

    ''' <summary>The length of the longest text in the column (0 for none).</summary>
    <Extension> Public Function DetectMaxLength(col As DataColumn) As Integer
        Return col.Table.Rows.Cast(Of DataRow).Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso Not r.IsNull(col)).Select(Function(r) r(col).ToString.Length).DefaultIfEmpty(0).Max
    End Function

    <Extension> Public Function IsDeleted(row As DataRow) As Boolean
        Return row.RowState = DataRowState.Deleted
    End Function

    ''' <summary>The header line a table read from a CSV file keeps (ExtendedProperties "CsvHeader"); Nothing when none.</summary>
    <Extension> Public Function GetCsvHeader(dt As DataTable) As String
        Return TryCast(dt.ExtendedProperties("CsvHeader"), String)
    End Function

End Module

Public Module ExtensionesDeReflection

    <Extension> Public Function NotNullableType(type As Type) As Type
        Return If(Nullable.GetUnderlyingType(type), type)
    End Function

    <Extension> Public Function IsStatic(prop As PropertyInfo) As Boolean
        Dim m = If(prop.GetGetMethod(True), prop.GetSetMethod(True))
        Return m IsNot Nothing AndAlso m.IsStatic
    End Function

    <Extension> Public Function [Get](prop As PropertyInfo, item As Object) As Object
        Return prop.GetValue(item)
    End Function

    ''' <summary>A list-like property: any IEnumerable but String.</summary>
    <Extension> Public Function IsEnumerable(prop As PropertyInfo) As Boolean
        Return prop.PropertyType IsNot GetType(String) AndAlso GetType(IEnumerable).IsAssignableFrom(prop.PropertyType)
    End Function

    ''' <summary>The attribute of the enum member's field.</summary>
    <Extension> Public Function GetEnumAttribute(Of T As Attribute)(value As [Enum]) As T
        Dim f = value.GetType.GetField(value.ToString)
        Return If(f Is Nothing, Nothing, f.GetCustomAttribute(Of T))
    End Function

End Module

Partial Public Module ExtensionesDeDirectoryInfo

    ''' <summary>The subfolder, created when it does not exist yet.</summary>
    <Extension> Public Function CombineExistingDirectory(dir As DirectoryInfo, name As String) As DirectoryInfo
        Dim result = dir.CombineDirectory(name)
        If Not result.Exists Then result.Create()
        Return result
    End Function

End Module

Partial Public Module ExtensionesDeUri

    <Extension> Public Function IsRelativeUri(uri As Uri) As Boolean
        Return Not uri.IsAbsoluteUri
    End Function

    ''' <summary>An https address of the Norteren content host (Uris.NorterenContent).</summary>
    <Extension> Public Function IsHttpsNorterenContent(uri As Uri) As Boolean
        Return uri.IsAbsoluteUri AndAlso uri.Scheme = Uri.UriSchemeHttps AndAlso uri.Host.Equals(Uris.NorterenContent.Host, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>A norteren://owner/project/path address.</summary>
    <Extension> Public Function HasNorterenProtocol(uri As Uri) As Boolean
        Return uri.IsAbsoluteUri AndAlso uri.Scheme = CustomProtocols.norteren.ToString
    End Function

End Module

Partial Public Module ExtensionesDeDataRow

    ''' <summary>The value of the row in that column, as Sql's GetItem by the column's name.</summary>
    <Extension> Public Function GetItem(Of T)(row As DataRow, column As DataColumn) As T
        Return Global.Sydadex.Sql.ExtensionesDeDataRow.GetItem(Of T)(row, column.ColumnName)
    End Function

End Module
