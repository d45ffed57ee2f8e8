' Treats an HTTP resource as a read-only FileLocation that can also act as a directory. Requests
' go to ActualUri, which is Uri plus QueryString. ClientOptions builds the method, headers, body
' and the current WebToken's authorization anew on each call. Serialization writes only Uri.
' Directory listings are empty, and writing, deleting and creating throw NotImplementedException.
Imports Sydadex.Sql
Imports System.Net
Imports System.Net.Http
<SDL("URI LOCATION", SerializationModes.Json)>
<ObsoleteName("SYDADEX SERVER LOCATION")>
Public Class UriLocation
    Inherits FileLocation
    Implements IDirectoryLocation
    Implements ICustomSerialize

    <ObsoleteName("InvariantAddress")>
    Public Property Uri As Uri

    <NoSerialize>
    Public ReadOnly Property ActualUri As Uri
        Get
            ' With an empty or missing QueryString the stored Uri is used unchanged. Otherwise
            ' QueryString is appended through AddCssQuery.
            If QueryString.IsNullOrEmpty Then
                Return Uri
            Else
                Return Uri.AddCssQuery(QueryString)
            End If
        End Get
    End Property

    <NoSerialize>
    Public Overrides ReadOnly Property FileName As String
        Get
            Return ActualUri?.GetFilename
        End Get
    End Property
    <NoSerialize>
    Public Overrides ReadOnly Property Localizator As String
        Get
            ' Built from Uri alone, so two locations that differ only in QueryString or request
            ' settings share the same Localizator.
            Return Uri.AbsoluteUri
        End Get
    End Property
    Public Property HttpHeader As String
    Public Property FormData As String
    Public Property ContentType As MimeType = MimeType.TextPlain
    Public Property Body As String
    Public Property QueryString As String
    Public Property Method As HttpMethod = HttpMethod.Get
    <NoSerialize>
    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName
        Get
            ' The final slash is trimmed first, so the last real path segment is returned as the
            ' name instead of an empty one.
            Return Uri.AbsoluteUri.TrimFinalSlash.ToUri.GetFilename
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return True
        End Get
    End Property
    Public Sub New()
    End Sub

    Public Sub New(uri As Uri)
        Me.Uri = uri
    End Sub
    Public Sub New(uri As String)
        Me.Uri = uri.ToUri
    End Sub
    Public Overrides Function Exists() As Boolean
        ' Existence means a full read request succeeded. Any exception returns False, and the
        ' stream is closed right away.
        Try
            Using stream = ReadStream()
                Return stream IsNot Nothing
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Overrides Function ParentDirectory() As IDirectoryLocation
        Return Nothing
    End Function

    Public Overrides Function ReadStream() As IO.Stream
        Return ActualUri.ReadStream(ClientOptions)
    End Function
    Public Overrides Function ReadAllBytes() As Byte()
        Return ActualUri.DownloadBytes(ClientOptions)
    End Function
    Public Overrides Function ReadAllText() As String
        ' FormData takes precedence over Method. It is posted as form-encoded content, and that
        ' call is given no ClientOptions.
        If FormData IsNot Nothing Then
            Dim post = FormData.CssYamlToFormUrlEncodedContent
            Return ActualUri.HttpPost(post)
        ElseIf Method = HttpMethod.Get Then
            Return ActualUri.DownloadString(ClientOptions)
        Else
            ' For any method other than GET, this path waits synchronously on the async download
            ' with the same options.
            Return Uri.DownloadStringAsync(ClientOptions).SyncResult
        End If
    End Function
    Private Function ClientOptions() As HttpClientOptions
        ' HttpHeader and Body are optional: when they are Nothing, the headers and content stay
        ' Nothing. Authorization is added only when a WebToken is current at the moment of the
        ' call.
        Dim headers = HttpHeader?.CssYamlToStringDictionary
        Dim stringContent = Body?.ToStringContent(ContentType)
        Dim options = New HttpClientOptions() With {
            .AdditionalHeaders = headers,
            .Method = Method,
            .PostContent = stringContent
        }
        If WebToken.Current IsNot Nothing Then
            options.AuthorizationHeader = WebToken.Current.AuthorizationHeader
        End If
        Return options
    End Function

    Public Overrides Sub Delete()
        Throw New NotImplementedException
    End Sub

    Public Function SerializeAs() As Object Implements ICustomSerialize.SerializeAs
        Return Uri
    End Function

    Public Sub Create() Implements IDirectoryLocation.Create
        Throw New NotImplementedException
    End Sub

    Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
        ' A combined location starts with default settings and does not copy this one's headers,
        ' body, method, form data or query string.
        Return New UriLocation(Uri.CombineUrl(filePath))
    End Function

    Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
        ' The combined address is turned into directory form so later combines resolve beneath it.
        Return New UriLocation(Uri.CombineUrl(directoryPath).ToDirectoryUri)
    End Function

    Public Function GetFiles(pattern As String, mode As IO.SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles
        ' This location never lists any children, whatever the pattern or search mode.
        Return {}
    End Function

    Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories
        Return {}
    End Function
    Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
        Return {}
    End Function
    Public Overrides Sub WriteStream(stream As IO.Stream)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub UpdateReadOnlyState()
    End Sub

    Public Function StatusCode() As HttpStatusCode
        ' Uses the same request options as ReadStream, so the status reflects the same headers,
        ' method and body.
        Return ActualUri.StatusCode(ClientOptions)
    End Function
End Class
