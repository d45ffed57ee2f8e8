' Treats an HTTP resource as a read-only file location, and also as a directory that cannot be
' listed. The request is built from the stored Uri plus an optional query string, headers, body,
' content type and method. ClientOptions gathers these, together with the current web token's
' authorization header, for every read. Writing, deleting and creating throw
' NotSupportedException, while listing calls return empty sequences.
Imports Sydadex.Sql
Imports ValmeZo.Language
Imports System.IO
Imports System.Net.Http
Imports System.Text.Json.Serialization

<SDL("URI LOCATION")>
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
            ' The query string is appended only when one is set; otherwise the stored Uri is used
            ' as is.
            Return If(Me.QueryString.IsNullOrEmpty, Me.Uri, Me.Uri.AddCssQuery(Me.QueryString))
        End Get
    End Property

    <NoSerialize>
    Public Overrides ReadOnly Property FileName As String
        Get
            Return Me.ActualUri?.GetFilename
        End Get
    End Property

    <NoSerialize>
    Public Overrides ReadOnly Property Localizator As String
        Get
            ' This uses the stored Uri without the query string, so locations that differ only by
            ' QueryString share one Localizator.
            Return Me.Uri.AbsoluteUri
        End Get
    End Property

    Public Property HttpHeader As String

    Public Property FormData As String

    Public Property ContentType As MimeType = MimeType.PlainText

    Public Property Body As String

    Public Property QueryString As String

    Public Property Method As HttpMethod = HttpMethod.Get

    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName
        Get
            ' The final slash is trimmed before the last segment is taken, so a directory URI
            ' ending in "/" is still named after its last segment.
            Return Me.Uri.AbsoluteUri.TrimFinalSlash.ToUri.GetFilename
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal uri As Uri)
        Me.Uri = uri
    End Sub

    Public Sub New(ByVal uri As String)
        Me.Uri = uri.ToUri
    End Sub

    Public Overrides Function Exists() As Boolean
        ' Existence is tested by actually opening the resource; any failure, such as a network or
        ' HTTP error, is reported as False.
        Try
            Using stream = Me.ReadStream
                Return stream IsNot Nothing
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Function ParentDirectory() As IDirectoryLocation
        Return Nothing
    End Function

    Public Overrides Function ReadStream() As Stream
        Return Me.ActualUri.ReadStream(Me.ClientOptions)
    End Function

    Public Overrides Function ReadAllBytes() As Byte()
        Return Me.ActualUri.DownloadBytes(Me.ClientOptions)
    End Function

    Public Overrides Function ReadAllText() As String
        ' FormData takes precedence. It is posted as form-urlencoded content with no client
        ' options, so HttpHeader, Body, Method and the token are not applied.
        If Me.FormData IsNot Nothing Then
            Dim content = Me.FormData.CssYamlToFormUrlEncodedContent
            Return Me.ActualUri.HttpPost(content, Nothing)
        End If

        If Me.Method = HttpMethod.Get Then
            Return Me.ActualUri.DownloadString(Me.ClientOptions)
        Else
            ' Methods other than GET run through the async download and block until it completes.
            Return Me.ActualUri.DownloadStringAsync(Me.ClientOptions).SyncResult
        End If
    End Function

    Private Function ClientOptions() As HttpClientOptions
        Dim h = Me.HttpHeader?.CssYamlToStringDictionary
        Dim c = Me.Body?.ToStringContent(Me.ContentType)
        ' HttpHeader and Body are optional; when they are Nothing, no extra headers or post
        ' content are sent.
        Dim result As New HttpClientOptions With {
            .AdditionalHeaders = h,
            .Method = Me.Method,
            .PostContent = c
        }
        ' When a current web token exists, its authorization header is attached to every request
        ' built from these options.
        If WebToken.Current IsNot Nothing Then
            result.AuthorizationHeader = WebToken.Current.AuthorizationHeader
        End If
        Return result
    End Function

    Public Overrides Sub Delete()
        Throw New NotSupportedException()
    End Sub

    Public Function SerializeAs() As Object Implements ICustomSerialize.SerializeAs
        Return Me.Uri
    End Function

    Public Sub Create() Implements IDirectoryLocation.Create
        Throw New NotSupportedException()
    End Sub

    Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
        Return New UriLocation(Me.Uri.CombineUrl(filePath))
    End Function

    Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
        ' The combined path is converted to a directory URI, so the result behaves as a directory
        ' location.
        Return New UriLocation(Me.Uri.CombineUrl(directoryPath).ToDirectoryUri)
    End Function

    ''' <summary>
    ''' A remote directory cannot be enumerated, so this returns no files whatever the pattern.
    ''' </summary>
    Public Function GetFiles(pattern As String, mode As SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles
        Return {}
    End Function

    Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories
        Return {}
    End Function

    Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
        Return {}
    End Function

    Public Overrides Sub WriteStream(stream As Stream)
        Throw New NotSupportedException()
    End Sub

    Public Overrides Sub UpdateReadOnlyState()
    End Sub

    Public Function StatusCode() As Net.HttpStatusCode
        ' This sends the same request as a read, so headers, body, query and token all affect the
        ' status returned.
        Return Me.ActualUri.StatusCode(Me.ClientOptions)
    End Function

End Class
