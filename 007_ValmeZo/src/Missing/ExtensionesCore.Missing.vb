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

    ''' <summary>A number taken from the MD5 hash of the text (its first four bytes): the same text, the same number.</summary>
    <Extension> Public Function Md5Integer(text As String) As Integer
        Return BitConverter.ToInt32(System.Security.Cryptography.MD5.HashData(System.Text.Encoding.UTF8.GetBytes(If(text, String.Empty))), 0)
    End Function

    ''' <summary>The first character as text; empty for an empty text.</summary>
    <Extension> Public Function FirstCharacter(text As String) As String
        Return If(String.IsNullOrEmpty(text), String.Empty, text.Substring(0, 1))
    End Function

    ''' <summary>The last character as text; empty for an empty text.</summary>
    <Extension> Public Function LastCharacter(text As String) As String
        Return If(String.IsNullOrEmpty(text), String.Empty, text.Substring(text.Length - 1))
    End Function

    ''' <summary>The first character that is not white space, as text; empty when there is none.</summary>
    <Extension> Public Function FirstVisibleChar(text As String) As String
        Return If(text?.TrimStart, String.Empty).FirstCharacter
    End Function

    ''' <summary>The UTF-8 bytes of the text, byte order mark first.</summary>
    <Extension> Public Function GetBytesUTF8WithBom(text As String) As Byte()
        Dim utf8 As New System.Text.UTF8Encoding(True)
        Return utf8.GetPreamble.Concat(utf8.GetBytes(If(text, String.Empty))).ToArray
    End Function

    ''' <summary>The bytes of the text in that encoding (UTF-8 without byte order mark when Nothing).</summary>
    <Extension> Public Function GetBytes(text As String, encoding As System.Text.Encoding) As Byte()
        Return If(encoding, New System.Text.UTF8Encoding(False)).GetBytes(If(text, String.Empty))
    End Function

    ''' <summary>A one-character text that is one of the characters of the set ("(" in "(,+").</summary>
    <Extension> Public Function IsContainedIn(text As String, characters As String) As Boolean
        Return Not String.IsNullOrEmpty(text) AndAlso characters IsNot Nothing AndAlso characters.Contains(text)
    End Function

    <Extension> Public Function IsInInsensitive(text As String, items As IEnumerable(Of String)) As Boolean
        Return items IsNot Nothing AndAlso items.Any(Function(i) String.Equals(i, text, StringComparison.OrdinalIgnoreCase))
    End Function

    <Extension> Public Function ContainsInsensitive(text As String, value As String) As Boolean
        Return text IsNot Nothing AndAlso value IsNot Nothing AndAlso text.IndexOf(value, StringComparison.OrdinalIgnoreCase) >= 0
    End Function

    <Extension> Public Function AreAllDigits(text As String) As Boolean
        Return Not String.IsNullOrEmpty(text) AndAlso text.All(Function(c) Char.IsDigit(c))
    End Function

    ''' <summary>The text between double quotes, for messages.</summary>
    <Extension> Public Function Quoted(text As String) As String
        Return ChrW(34) & text & ChrW(34)
    End Function

    ''' <summary>The text without that ending, when it has it ("App32".TrimFinal("32") gives "App").</summary>
    <Extension> Public Function TrimFinal(text As String, ending As String) As String
        If text Is Nothing OrElse String.IsNullOrEmpty(ending) OrElse Not text.EndsWith(ending) Then Return text
        Return text.Substring(0, text.Length - ending.Length)
    End Function

    ''' <summary>The text as the plain content of an HTTP request.</summary>
    <Extension> Public Function ToStringContent(text As String) As Net.Http.StringContent
        Return New Net.Http.StringContent(If(text, String.Empty))
    End Function

    ''' <summary>A text that can be a (schema-qualified, maybe bracketed) procedure name: no spaces or other signs.</summary>
    <Extension> Public Function MayBeProcedureName(text As String) As Boolean
        Return Not String.IsNullOrWhiteSpace(text) AndAlso Regex.IsMatch(text, "^[\w\.\[\]""]+$")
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

    ''' <summary>The UTF-8 text of base 64; the URL-safe form without padding (as a JWT's segments) is read too.</summary>
    <Extension> Public Function DecodeBase64(base64 As String) As String
        Dim standard = base64.Replace("-"c, "+"c).Replace("_"c, "/"c)
        standard = standard.PadRight(standard.Length + (4 - standard.Length Mod 4) Mod 4, "="c)
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(standard))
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
    ''' <summary>The date rounded to the nearest second.</summary>
    <Extension> Public Function RoundToSeconds(d As Date) As Date
        Return New Date((d.Ticks + TimeSpan.TicksPerSecond \ 2) \ TimeSpan.TicksPerSecond * TimeSpan.TicksPerSecond, d.Kind)
    End Function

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

    ''' <summary>The items' texts one after another ("Order", "Id" give "OrderId").</summary>
    <Extension> Public Function Join(Of T)(items As IEnumerable(Of T)) As String
        Return String.Concat(items)
    End Function

    ''' <summary>The conditions one per line, joined by AND.</summary>
    <Extension> Public Function JoinANDLines(items As IEnumerable(Of String)) As String
        Return String.Join(vbCrLf & "AND ", items)
    End Function

    <Extension> Public Function IsNotNullOrEmpty(Of T)(items As IEnumerable(Of T)) As Boolean
        Return items IsNot Nothing AndAlso items.Any
    End Function

    ''' <summary>The items followed by one more; no items (Nothing) count as none (EngineAction.AddSubAction adds the first).</summary>
    <Extension> Public Function ConcatOne(Of T)(items As IEnumerable(Of T), item As T) As IEnumerable(Of T)
        Return If(items, Enumerable.Empty(Of T)).Concat({item})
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

    ''' <summary>The text and a line of equal signs as long as it under it.</summary>
    <Extension> Public Sub AppendTitleLine(sb As Text.StringBuilder, text As String)
        sb.AppendLine(text)
        sb.AppendLine(New String("="c, If(text?.Length, 0)))
    End Sub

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

    ''' <summary>The value kept under that name in the table's ExtendedProperties; the default when there is none.
    ''' (The TableExtendeProperties forms of ExtensionesDeDataTable store and read through these.)</summary>
    <Extension> Public Function GetExtendedProperty(Of T)(dt As DataTable, name As String, Optional defaultValue As T = Nothing) As T
        If dt Is Nothing OrElse Not dt.ExtendedProperties.ContainsKey(name) OrElse dt.ExtendedProperties(name) Is Nothing Then Return defaultValue
        Return ExtendedPropertyAs(dt.ExtendedProperties(name), defaultValue)
    End Function

    <Extension> Public Sub SetExtendedProperty(Of T)(dt As DataTable, name As String, value As T)
        dt.ExtendedProperties(name) = value
    End Sub

    <Extension> Public Function GetExtendedProperty(Of T)(dc As DataColumn, name As String, Optional defaultValue As T = Nothing) As T
        If dc Is Nothing OrElse Not dc.ExtendedProperties.ContainsKey(name) OrElse dc.ExtendedProperties(name) Is Nothing Then Return defaultValue
        Return ExtendedPropertyAs(dc.ExtendedProperties(name), defaultValue)
    End Function

    ''' <summary>
    ''' The value as T. A table read back from XML (DataSet.ReadXml) holds its extended properties as text: the text is
    ''' converted when T is a number, enum or date; any other (a schema table written as text) gives the default.
    ''' </summary>
    Private Function ExtendedPropertyAs(Of T)(value As Object, defaultValue As T) As T
        If TypeOf value Is T Then Return CType(value, T)
        Dim target = If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))
        If Not (target.IsPrimitive OrElse target.IsEnum OrElse target Is GetType(Decimal) OrElse target Is GetType(Date)) Then Return defaultValue
        Try
            Return CType(GetType(T).CreateFrom(value), T)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    <Extension> Public Sub SetExtendedProperty(Of T)(dc As DataColumn, name As String, value As T)
        dc.ExtendedProperties(name) = value
    End Sub

    ''' <summary>The header line a table read from a CSV file keeps (ExtendedProperties "CsvHeader"); Nothing when none.</summary>
    <Extension> Public Function GetCsvHeader(dt As DataTable) As String
        Return TryCast(dt.ExtendedProperties("CsvHeader"), String)
    End Function

End Module

Public Module ExtensionesDeReflection

    <Extension> Public Function NotNullableType(type As Type) As Type
        Return If(Nullable.GetUnderlyingType(type), type)
    End Function

    ''' <summary>The property's name, then its older SDL names (ObsoleteName): ActionPropertiesCronoView lists the second.</summary>
    <Extension> Public Iterator Function AlternativeNames(prop As PropertyInfo) As IEnumerable(Of String)
        Yield prop.Name
        For Each att As ObsoleteNameAttribute In prop.GetCustomAttributes(Of ObsoleteNameAttribute)()
            Yield att.Name
        Next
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

    ''' <summary>The nuget/Squirrel view of an updates folder (UpdatesBucket reads its RELEASES file).</summary>
    <Extension> Public Function ToNugetUrl(uri As Uri) As NugetUrl
        Return New NugetUrl(uri)
    End Function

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

Partial Public Module ExtensionesDeFileLocation

    ''' <summary>The dataset the file holds (a local file as FileInfo.ReadDataset reads it, zipped or not).</summary>
    <Extension> Public Function ReadDataset(location As FileLocation, engine As EngineContext) As DataSet
        If TypeOf location Is FileInfoLocation Then Return CType(location, FileInfoLocation).File.ReadDataset
        Using stream = location.ReadStream()
            Return stream.ReadDataset
        End Using
    End Function

End Module

Partial Public Module ExtensionesDeFileInfo

    ''' <summary>Writes the dataset as XML with its schema (ReadDataset reads it back); a .zip file holds that XML as its one entry.</summary>
    <Extension> Public Sub SaveDataset(file As FileInfo, ds As DataSet)
        If file.FileExtension = FileExtensions.zip Then
            Dim xml = TempDirectory.GetTempFile(FileExtensions.xml)
            ds.WriteXml(xml.FullName, XmlWriteMode.WriteSchema)
            file.DeleteIfExists()
            file.CreateZipArchive({xml})
            xml.Delete()
        Else
            ds.WriteXml(file.FullName, XmlWriteMode.WriteSchema)
        End If
    End Sub

    ''' <summary>The dataset of an XML file, its schema read from the schema file when one is given.</summary>
    <Extension> Public Function InferDataset(file As FileInfo, schema As FileInfo) As DataSet
        Using stream = file.OpenRead
            Return stream.InferDataset(schema)
        End Using
    End Function

End Module

Partial Public Module ExtensionesDeObject

    ''' <summary>The SDL text of the object; Nothing when it can not be written.</summary>
    <Extension> Public Function TrySydadexSerialize(value As Object) As String
        Try
            Return Global.Sydadex.Sql.ExtensionesDeObject_Sql.SydadexSerialize(value)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module


Partial Public Module ExtensionesDeDataSource

    ''' <summary>The rows of the table (SELECT count(*) through SelectCountAction); BULK ODBC skips an empty source table with it.</summary>
    Public Function TableOrQueryRowsCount(ds As Sydadex.Sql.IDataSource, tableOrQuery As String, engine As EngineContext) As Long
        Return SelectCountAction.Execute(ds, tableOrQuery, engine)
    End Function

    ''' <summary>Every row of the table (EXPORT DATASET), read with the same SELECT the metadata reads use.</summary>
    ''' <remarks>The table is taken out of the result's data set and named as the source table (its name part), so a data set can
    ''' hold it under that name.</remarks>
    <Extension> Public Function ReadTable(ds As Sydadex.Sql.IDataSource, tableName As String) As DataTable
        Dim table = ds.ExecuteQuery(ds.SelectSql(tableName.ToIdentifier).ToQueryStatement)
        table.DataSet?.Tables.Remove(table)
        table.TableName = tableName.ToIdentifier.Name.SinCorchetes
        Return table
    End Function

End Module

Public Module ExtensionesDeSqlVariable

    ''' <summary>The variable has that name, compared as names are (EsEquivalente): EngineContext.AddParseVariableIfNotExists.</summary>
    <Extension> Public Function IsNamed(variable As Sydadex.Sql.ISqlVariable, name As String) As Boolean
        Return variable.Name.EsEquivalente(name)
    End Function

End Module
