Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

''' <summary>Paths, URIs and identifiers written as text.</summary>
Partial Public Module ExtensionesDeString

#Region "Rutas"

    Private Function BaseDirectoryText(baseDirectory As Object) As String
        If baseDirectory Is Nothing Then Return Nothing
        If TypeOf baseDirectory Is DirectoryInfo Then Return DirectCast(baseDirectory, DirectoryInfo).FullName
        If TypeOf baseDirectory Is GenericPathString Then Return DirectCast(baseDirectory, GenericPathString).Fullname
        Return baseDirectory.ToString
    End Function

    ''' <summary>
    ''' The full path a text stands for: "{special:temp}\x" starts at the special folder (see
    ''' Directories), a relative path starts at the base directory, and either slash separates.
    ''' </summary>
    Private Function ResolvePath(path As String, baseDirectory As Object) As String
        Dim p = path.Trim
        Dim m = Regex.Match(p, "^\{special:([^}]+)\}[\\/]?")
        If m.Success Then
            Dim special = CoreModule.GetEnumValues(Of Global.Sydadex.Sql.SpecialDirectories)().
                          Where(Function(s) s.DescriptionAttribute.EsIgualA(m.Groups(1).Value)).ToList
            Dim dir = If(special.Count = 1, Directories.GetSpecialDirectory(special.Single), Nothing)
            If dir IsNot Nothing Then p = IO.Path.Combine(dir.FullName, p.Substring(m.Length))
        End If
        If IO.Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
        Dim base = BaseDirectoryText(baseDirectory)
        If Not IO.Path.IsPathRooted(p) AndAlso Not String.IsNullOrEmpty(base) Then p = IO.Path.Combine(base, p)
        Return p
    End Function

    <Extension> Public Function ToFileInfo(path As String, Optional baseDirectory As Object = Nothing) As FileInfo
        If String.IsNullOrWhiteSpace(path) Then Return Nothing
        Return New FileInfo(ResolvePath(path, baseDirectory))
    End Function

    <Extension> Public Function TryToFileInfo(path As String, Optional baseDirectory As Object = Nothing) As FileInfo
        Try
            Return path.ToFileInfo(baseDirectory)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <Extension> Public Function ToDirectoryInfo(path As String, Optional baseDirectory As Object = Nothing) As DirectoryInfo
        If String.IsNullOrWhiteSpace(path) Then Return Nothing
        Return New DirectoryInfo(ResolvePath(path, baseDirectory))
    End Function

    <Extension> Public Function TryToDirectoryInfo(path As String, Optional baseDirectory As Object = Nothing) As DirectoryInfo
        Try
            Return path.ToDirectoryInfo(baseDirectory)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <Extension> Public Function TryToUri(s As String) As Uri
        Dim u As Uri = Nothing
        If Uri.TryCreate(s, UriKind.Absolute, u) Then Return u
        Return Nothing
    End Function

    <Extension> Public Function ReplaceWindowsSlashesForWebSlashes(s As String) As String
        Return s?.Replace("\"c, "/"c)
    End Function

#End Region

#Region "Identificadores y SQL"

    ''' <summary>A (possibly qualified) name as an identifier.</summary>
    <Extension> Public Function ToIdentifier(name As String) As IIdentifier
        Return New Identifier(IdentifierType.None, name)
    End Function

    <Extension> Public Function IsKeyword(word As String) As Boolean
        If String.IsNullOrWhiteSpace(word) Then Return False
        Return Language.SydadexKeywords.Contains(word.ToUpper) OrElse Language.SqlKeywords.Contains(word.ToUpper)
    End Function

    <Extension> Public Function Parenthesis(s As String) As String
        Return "(" & s & ")"
    End Function

    ''' <summary>In parentheses unless it already is.</summary>
    <Extension> Public Function AddParenthesis(s As String) As String
        Dim t = s.EmptyIfNull.Trim
        If t.StartsWith("(") AndAlso t.EndsWith(")") Then Return t
        Return "(" & t & ")"
    End Function

    Private Const SignatureMark As String = "-- sydadex signature: "

    ''' <summary>The text with a last line that signs it (the SHA-256 of the text).</summary>
    <Extension> Public Function SqlSigned(s As String) As String
        Return s.EmptyIfNull & vbCrLf & SignatureMark & s.EmptyIfNull.SHA256
    End Function

    ''' <summary>
    ''' Whether the text carries the maker's signature. The maker's signing key is not in the parts (SqlSigned's
    ''' line is only a checksum anyone can write), so no text passes: the checks that rest on it (the local UPDATES
    ''' that would move the expiry date, the device file, the installation list) stay closed.
    ''' </summary>
    <Extension> Public Function IsSqlSigned(s As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The CSV text (first line the column names; ";" , or tab between cells) as one SELECT that
    ''' gives its rows: the first row names the columns, the others follow by UNION ALL. A column
    ''' whose cells are all numbers is numeric, any other is text; an empty cell is NULL.
    ''' </summary>
    <Extension> Public Function CsvToSql(csv As String, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        Dim lines = csv.Lineas.Where(Function(l) l.Trim.Length > 0).ToList
        If lines.Count = 0 Then Return Nothing
        Dim header = lines.First
        Dim separator = If(header.Contains(";"), ";", If(header.Contains(vbTab), vbTab, ","))
        Dim names = header.SplitConsiderandoComillas(separator).Select(Function(c) c.Trim.SinComillas).ToList
        Dim rows = lines.Skip(1).Select(Function(l) l.SplitConsiderandoComillas(separator).Select(Function(c) c.SinComillas).ToList).ToList
        Dim cell = Function(row As List(Of String), i As Integer) If(i < row.Count, row(i), "")
        Dim numeric = names.Select(Function(n, i) rows.All(Function(r) cell(r, i).Length = 0 OrElse Regex.IsMatch(cell(r, i).Trim, "^-?\d+(\.\d+)?$"))).ToList
        Dim literal = Function(value As String, i As Integer) As String
                          If value.Length = 0 Then Return "NULL"
                          If numeric(i) Then Return value.Trim
                          Return If(dialect = SqlDialect.SQLServer, "N", "") & value.EntrecomillaSimple
                      End Function
        Dim columns = names.Select(Function(n) n.EncorchetaSiToca(dialect)).ToList
        If rows.Count = 0 Then
            Return "SELECT " & columns.Select(Function(c) $"NULL AS {c}").JoinComma & " WHERE 1=0"
        End If
        Dim sb As New Text.StringBuilder
        sb.Append("SELECT " & columns.Select(Function(c, i) $"{literal(cell(rows.First, i), i)} AS {c}").JoinComma)
        For Each r In rows.Skip(1)
            sb.AppendLine()
            sb.Append("UNION ALL SELECT " & names.Select(Function(n, i) literal(cell(r, i), i)).JoinComma)
        Next
        Return sb.ToString
    End Function

#End Region

#Region "Números y códigos"

    ''' <summary>Nothing for 0, the number otherwise.</summary>
    <Extension> Public Function NullIfZero(num As Integer) As Integer?
        If num = 0 Then Return Nothing
        Return num
    End Function

    ''' <summary>Only hexadecimal digits (and at least one).</summary>
    <Extension> Public Function IsHexNumber(s As String) As Boolean
        Return Not String.IsNullOrEmpty(s) AndAlso s.All(Function(c) Uri.IsHexDigit(c))
    End Function

    ''' <summary>The bytes a hexadecimal text holds, in URL-safe Base64 (ExtensionesDeStream.EncodeBase64).</summary>
    Public Function HexToBase64(hex As String) As String
        Return ExtensionesDeStream.EncodeBase64(hex.HexToByteArray)
    End Function

    ''' <summary>The reverse of HexToBase64: lowercase hexadecimal.</summary>
    Public Function Base64ToHex(base64 As String) As String
        Dim b64 = base64.Replace("-"c, "+"c).Replace("_"c, "/"c)
        b64 &= New String("="c, (4 - b64.Length Mod 4) Mod 4)
        Return Convert.ToHexString(Convert.FromBase64String(b64)).ToLowerInvariant
    End Function

#End Region

#Region "Texto"

    <Extension> Public Function Md5Hash(s As String) As String
        Return s.MD5
    End Function

    <Extension> Public Function RemoveBom(s As String) As String
        If s Is Nothing Then Return Nothing
        Return s.TrimStart(ChrW(&HFEFF))
    End Function

    ''' <summary>The text without the characters outside CoreModule.NormalChars.</summary>
    <Extension> Public Function RemoveNotNormalChars(s As String) As String
        If s Is Nothing Then Return Nothing
        Dim normal = CoreModule.NormalChars
        Return New String(s.Where(Function(c) normal.Contains(c)).ToArray)
    End Function

    ''' <summary>The text compressed (GZip) and written in URL-safe Base64 (see ExtensionesDeStream.Zip).</summary>
    <Extension> Public Function Zip(s As String) As String
        Using ms As New MemoryStream(Text.Encoding.UTF8.GetBytes(s.EmptyIfNull))
            Return ms.Zip
        End Using
    End Function

    ''' <summary>The text of a Zip result.</summary>
    <Extension> Public Function UnZip(s As String) As String
        Dim b64 = s.Replace("-"c, "+"c).Replace("_"c, "/"c)
        b64 &= New String("="c, (4 - b64.Length Mod 4) Mod 4)
        Using ms As New MemoryStream(Convert.FromBase64String(b64))
            Return ms.UnZip
        End Using
    End Function

#End Region

End Module

Partial Public Module ExtensionesDeEnumerable

    <Extension> Public Function ContainsInsensitive(items As IEnumerable(Of String), value As String) As Boolean
        Return items.EmptyIfNull.Any(Function(i) String.Equals(i, value, StringComparison.OrdinalIgnoreCase))
    End Function

    <Extension> Public Function DistinctInsensitive(items As IEnumerable(Of String)) As IEnumerable(Of String)
        Return items.EmptyIfNull.Distinct(StringComparer.OrdinalIgnoreCase)
    End Function

    <Extension> Public Function ContainsAny(Of T)(items As IEnumerable(Of T), others As IEnumerable(Of T)) As Boolean
        Dim l = items.EmptyIfNull.ToList
        Return others.EmptyIfNull.Any(Function(o) l.Contains(o))
    End Function

    ''' <summary>The same items, whatever their order and repetitions.</summary>
    <Extension> Public Function ContainsTheSame(Of T)(items As IEnumerable(Of T), others As IEnumerable(Of T)) As Boolean
        Return New HashSet(Of T)(items.EmptyIfNull).SetEquals(others.EmptyIfNull)
    End Function

    ''' <summary>The items in a list of their common type (List(Of Integer) for integers), List(Of Object) when they differ.</summary>
    <Extension> Public Function ToTypedList(items As IEnumerable(Of Object)) As IList
        Dim l = items.EmptyIfNull.ToList
        Dim types = l.Where(Function(i) i IsNot Nothing).Select(Function(i) i.GetType).Distinct.ToList
        Dim itemType = If(types.Count = 1, types.Single, GetType(Object))
        Return itemType.CreateList(l)
    End Function

    <Extension> Public Function GetCatalogByName(catalogs As IEnumerable(Of ICatalog), name As String) As ICatalog
        Return catalogs.EmptyIfNull.FirstOrDefault(Function(c) c IsNot Nothing AndAlso c.Name.EsEquivalente(name))
    End Function

    ''' <summary>The SQL of each RenreVo script, one after another.</summary>
    <Extension> Public Function TranspileMany(scripts As IEnumerable(Of String), Optional context As ISharedContext = Nothing) As IEnumerable(Of String)
        Return scripts.EmptyIfNull.SelectMany(Function(s) s.Transpile(context)).ToList
    End Function

End Module

Partial Public Module ExtensionesDeDate

    <Extension> Public Function IsoDate(d As Date) As String
        Return d.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>RFC 1123 (HTTP) form, in UTC: Wed, 31 Jan 2024 13:45:00 GMT.</summary>
    <Extension> Public Function RfcDate(d As Date) As String
        Dim utc = If(d.Kind = DateTimeKind.Local, d.ToUniversalTime, d)
        Return utc.ToString("r", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Extension> Public Function RoundDouble(value As Double, decimals As Integer) As Double
        Return Math.Round(value, decimals)
    End Function

End Module

Public Module ExtensionesDeReflection

    ''' <summary>The name a class is known by in scripts: its NameAttribute, or its own name.</summary>
    <Extension> Public Function GetName(t As Type) As String
        Return If(t.GetAttribute(Of NameAttribute)?.Name, t.Name)
    End Function

End Module

Partial Public Module ExtensionesDeDataTable

    ''' <summary>The column of that name, ignoring case; Nothing when there is none.</summary>
    <Extension> Public Function GetColumn(dt As DataTable, name As String) As DataColumn
        Return dt.DataColumns.FirstOrDefault(Function(c) c.ColumnName.EsEquivalente(name))
    End Function

End Module

Public Module ExtensionesDeCml

    ''' <summary>The element tree as XML: each element's attributes evaluated to text, its items as child elements.</summary>
    <Extension> Public Function ToXDocument(element As ICmlElement) As XDocument
        Return New XDocument(element.ToXElement)
    End Function

    <Extension> Public Function ToXElement(element As ICmlElement) As XElement
        Dim x As New XElement(Xml.XmlConvert.EncodeLocalName(element.Name))
        For Each kv In element.Attributes.EmptyIfNull
            Dim value = kv.Value?.Evaluate
            If value IsNot Nothing AndAlso value IsNot DBNull.Value Then x.SetAttributeValue(Xml.XmlConvert.EncodeLocalName(kv.Key), Language.ToNeutralForm(value))
        Next
        For Each item In element.Items.EmptyIfNull
            x.Add(item.ToXElement)
        Next
        Return x
    End Function

End Module
