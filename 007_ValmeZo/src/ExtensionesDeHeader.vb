' Reads and writes a block of key=value lines at the start of a file, fenced by "---" lines, and
' holds the parsed block as an ExpressionDictionary that is cached per file. Every read goes
' through SydadexHeader(FileInfo), which returns Nothing for a missing file. Every write goes
' through WriteHeader, which serializes the whole dictionary and rewrites the file with the
' existing body kept after it. ReadObject and SaveObject use reflection to map header keys to and
' from the properties of a type.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Sydadex.Sql

Public Module ExtensionesDeHeader
    ''' <summary>
    ''' Parsed headers are kept per file in SydadexHeaderFast, so repeated reads of the same file do
    ''' not parse its header each time.
    ''' </summary>
    Private ReadOnly SydadexHeaderFast As New FileContentDictionary(Of ExpressionDictionary)

    <Extension>
    Public Function ReadExpressionDictionaryHeader(header As String) As ExpressionDictionary
        Return New ExpressionDictionary(HeaderParser.Parse(header))
    End Function

    <Extension>
    Friend Function SydadexHeader(dic As ExpressionDictionary) As String
        ' Each entry becomes "key=value" with trailing whitespace trimmed, and the entries are
        ' joined by CRLF, so an empty dictionary gives an empty string.
        Dim r = (From i In dic Select String.Format("{0}={1}", i.Key.EncorchetaSiToca(), i.Value.SydadexSerialize()).TrimEndWhitespaces()).ToList()
        Return String.Join(vbCrLf, r)
    End Function

    <Extension>
    Public Function SydadexHeader(fi As FileInfo) As ExpressionDictionary
        ' Callers that write, such as WriteHeaderProperty and SaveObject, replace this Nothing
        ' with a new empty dictionary.
        If Not fi.Exists Then Return Nothing
        Return SydadexHeaderFast.GetOrAdd(fi, Function() fi.YamlHeader().ReadExpressionDictionaryHeader())
    End Function

    <Extension>
    Public Function AutorizacionesPropias(fs As FileSystemInfo) As IEnumerable(Of IAuthorization)
        Dim f = TryCast(fs, FileInfo)

        ' Metadata files keep their authorizations in the deserialized catalog, not in the header,
        ' and a failed deserialize yields Nothing through the ?. operator.
        If f IsNot Nothing AndAlso f.FileExtension() = FileExtensions.metadata Then

            Dim meta = f.TrySydadexDeserialize(Of ICommonCatalog)()

            Return meta?.Authorizations
        End If

        ' For a directory, the authorizations come from the header of its config file.
        Dim fic = If(TypeOf fs Is FileInfo, fs, fs.TryCast(Of DirectoryInfo)().ConfigFile())

        If Not CType(fic, FileInfo).Exists Then Return Nothing

        Try
            ' Any exception while reading or converting "Auth" gives Nothing, the same result as a
            ' missing file.
            Return CType(fic, FileInfo).ReadHeaderProperty(Of IEnumerable(Of IAuthorization))("Auth")
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <Extension>
    Public Function ReadHeaderProperty(Of T)(fi As FileInfo, name As String) As T
        ' A header that fails to parse is treated like an absent one, so the caller gets the
        ' default of T.
        Dim header = Sydadex.Sql.Try(Function() fi.SydadexHeader(), Nothing)
        If header Is Nothing Then Return Nothing

        ' The containing directory's path is passed to GetItem together with the key name.
        Dim key = CType(fi.Directory.ToString(), GenericPathString)

        Return header.GetItem(Of T)(name, key)
    End Function

    <Extension>
    Friend Sub WriteHeader(fi As FileInfo, header As ExpressionDictionary)
        ' Only the header is replaced, and the text after the old header is kept as the body.
        Dim body = If(fi.Exists, fi.RemoveYamlHeader(), String.Empty)

        Dim sb As New StringBuilder()
        Dim dic = header.SydadexHeader()

        ' With an empty header no "---" fences are written, so the file holds only the body.
        If Not dic.IsNullOrEmpty Then
            sb.AppendLine("---")
            sb.AppendLine(dic.TrimAllWhitespace())
            sb.AppendLine("---")
            sb.AppendLine()
        End If

        ' The body's leading whitespace is stripped, so the single blank line after the closing
        ' fence is the only separator.
        If Not body.IsNullOrEmpty Then sb.Append(body.TrimStartWhitespaces)

        fi.WriteText(sb.ToString())
        ' Refresh updates the cached FileInfo state, such as Exists, after the write.
        fi.Refresh()
    End Sub


    <Extension>
    Public Sub WriteHeaderProperty(Of T)(fi As FileInfo, name As String, value As T)
        ' This is read-modify-write: every other key already in the header is written back
        ' unchanged.
        Dim header = fi.SydadexHeader().IfIsNull(New ExpressionDictionary())

        header.SetItemOrNull(name, value)

        fi.WriteHeader(header)
    End Sub

    <Extension>
    Public Function TryReadObject(Of T)(file As FileInfo) As T
        ' An exception or a Nothing result falls back to a freshly created T.
        Dim obj = Sydadex.Sql.Try(Function() file.ReadObject(Of T)(), Nothing)

        If obj Is Nothing Then Return CType(Create(GetType(T)), T)

        Return obj
    End Function

    <Extension>
    Public Function ReadObject(Of T)(file As FileInfo) As T
        Dim result As Object = Create(GetType(T))
        Dim header = file.SydadexHeader()

        ' For a missing file the header is Nothing and header.Keys throws, which TryReadObject
        ' catches. Keys with no matching property or no setter are skipped.
        For Each key In header.Keys
            Dim prop = GetType(T).GetPropertyByName(key)
            If prop?.SetMethod IsNot Nothing Then
                Dim valor As Object = prop.PropertyType.CreateFrom(header(key))
                prop.SetValue(result, valor)
            End If
        Next

        Return CType(result, T)
    End Function

    <Extension>
    Public Sub SaveObject(Of T)(file As FileInfo, item As T)
        Dim header = (file.SydadexHeader()).IfIsNull(New ExpressionDictionary())

        ' SerializationType can supply a different type whose properties are the ones written;
        ' otherwise T itself is used.
        Dim type = GetType(T).SerializationType()

        If type Is Nothing Then type = GetType(T)

        For Each prop In type.GetSerializableProperties()

            Dim value = CType(prop.GetValue(item), Object)

            value = prop.ConvertValueForSerializeAsString(value)

            header.SetItemOrNull(prop.Name, value)
        Next

        file.WriteHeader(header)

    End Sub

End Module
