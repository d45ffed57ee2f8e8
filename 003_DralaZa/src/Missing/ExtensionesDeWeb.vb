Imports System.Net
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>Web and JSON helpers the DralaZa jobs call (GET, POST, updates, Buffer).</summary>
Public Module ExtensionesDeWeb

    ''' <summary>The text at the address; Nothing when it can't be downloaded.</summary>
    <Extension>
    Public Function TryDownloadString(uri As Uri) As String
        Try
            Return ExtensionesDeUriHttp.DownloadString(uri)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>The JSON at the address read as T; Nothing when it can't be downloaded or read.</summary>
    <Extension>
    Public Function TryDownloadJson(Of T)(uri As Uri) As T
        Dim json = uri.TryDownloadString
        If json Is Nothing Then Return Nothing
        Return json.TryJsonDeserialize(Of T)
    End Function

    ''' <summary>The address with the service parameters, evaluated in the engine, added to its query.</summary>
    <Extension>
    Public Function AddServiceParameters(uri As Uri, parameters As IEnumerable(Of ISqlVariable), engine As EngineContext) As Uri
        Return uri.AddQuery(parameters.ToDictionary(engine).Select(Function(p) New KeyValuePair(Of String, String)(p.Key.Desencorcheta, p.Value?.ToString)))
    End Function

    ''' <summary>Sends the content (a text as it is, form fields as a form) and gives the answer as text.</summary>
    <Extension>
    Public Function Upload(client As WebClient, address As Uri, content As Object) As String
        Dim fields = TryCast(content, Specialized.NameValueCollection)
        If fields IsNot Nothing Then Return client.Encoding.GetString(client.UploadValues(address, fields))
        Return client.UploadString(address, CStr(content))
    End Function

    ''' <summary>Posts the fields as a form (application/x-www-form-urlencoded) and gives the answer as text.</summary>
    <Extension>
    Public Function Post(uri As Uri, fields As Specialized.NameValueCollection) As String
        Using client As New WebClient With {.Encoding = System.Text.Encoding.UTF8}
            Return client.Upload(uri, fields)
        End Using
    End Function

    ''' <summary>The JSON as XML (an array or several top properties go under a root element).</summary>
    <Extension>
    Public Function JsonToXml(json As String) As XDocument
        Return JsonConvert.DeserializeXNode(json, "root")
    End Function

    ''' <summary>The text as an XML document; Nothing when it isn't well-formed XML.</summary>
    <Extension>
    Public Function TryToXml(text As String) As XDocument
        Try
            Return XDocument.Parse(text)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>The DataSet inferred from the JSON (through its XML form).</summary>
    <Extension>
    Public Function JsonToDataset(json As String) As DataSet
        Return json.JsonToXml.InferDataset
    End Function

    ''' <summary>One T per row, read as the SDL reads an object from the row's columns.</summary>
    <Extension>
    Public Function CronoDeserializeList(Of T)(table As DataTable) As List(Of T)
        Return table.Rows.Cast(Of DataRow).Select(Function(row) Sydadex.Sql.ExtensionesDeDataRow.ToExpressionDictionary(row).SydadexDeserialize(Of T)).ToList
    End Function

    ''' <summary>The release's line of a Squirrel RELEASES file (AuditReleaseVersion.SquirrelLine, the older copy of ReleaseItem).</summary>
    <Extension>
    Public Function SquirrelLine(release As ReleaseItem) As String
        Return $"{release.Hash} {release.FileName} {release.Length}"
    End Function

    ''' <summary>The query of the request as the log writes it: its items ordered by name, as name=value joined by &amp;.</summary>
    <Extension>
    Public Function GetNormalizedQueryStringForLog(request As Microsoft.AspNetCore.Http.HttpRequest) As String
        Return String.Join("&", request.Query.OrderBy(Function(q) q.Key, StringComparer.OrdinalIgnoreCase).Select(Function(q) $"{q.Key}={q.Value}"))
    End Function

    ''' <summary>The UTF-8 bytes of the text.</summary>
    <Extension>
    Public Function GetBytes(text As String) As Byte()
        Return System.Text.Encoding.UTF8.GetBytes(text)
    End Function

End Module
