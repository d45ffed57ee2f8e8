' Treats a file in a remote Norteren project as a FileLocation. Owner, Project and Path are kept
' behind Uri through GetUri and SetUri, and every endpoint property is rebuilt from the current
' location each time it is read, so changing Uri redirects later calls. The read-only flag is
' asked from the server once and then cached. Setting Uri does not clear that cache, and neither
' does UpdateReadOnlyState.
Imports Sydadex.Sql
Imports System.Net.Http
Imports System.Net.WebRequestMethods
Imports ValmeZo.Language
''' <summary>
''' File in a hosted Norteren project. Every operation is an HTTP call to a per-method endpoint and
''' sends AuthorizationHeader.
''' </summary>
<MarkAttribute(CustomProtocols.norteren)>
Public Class NorterenFileLocation
    Inherits FileLocation
    Implements INorterenFileLocation

    Public Property Owner As String Implements INorterenLocation.Owner
    Public Property Project As String Implements INorterenLocation.Project
    Public Property Path As String Implements INorterenLocation.Path
    Private _AuthorizationHeader As String
    ''' <summary>
    ''' Holds Nothing until IsReadOnly first queries the GetIsReadOnly endpoint. After that the
    ''' value is kept.
    ''' </summary>
    Private _IsReadOnly As Boolean?

    Public Overrides ReadOnly Property Localizator As String
        Get
            Return Uri.ToString
        End Get
    End Property
    Public Overrides ReadOnly Property FileName As String
        Get
            Return Uri.GetFilename
        End Get
    End Property
    Public Property Uri As Uri Implements INorterenLocation.Uri
        Get
            Return Me.GetUri
        End Get
        Set(value As Uri)
            Me.SetUri(value)
        End Set
    End Property
    Public Property AuthorizationHeader As String Implements INorterenLocation.AuthorizationHeader
        Get
            ' A header set explicitly wins. Otherwise the current WebToken's header is read again
            ' on each access, and it is Nothing when there is no token.
            Return _AuthorizationHeader.IfIsNull(WebToken.Current?.AuthorizationHeader)
        End Get
        Set(value As String)
            _AuthorizationHeader = value
        End Set
    End Property
    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            If Not _IsReadOnly.HasValue Then
                _IsReadOnly = GetIsReadOnly.HttpGet(Of Boolean)(AuthorizationHeader)
            End If
            Return _IsReadOnly.Value
        End Get
    End Property
    Public Sub New()
    End Sub
    Public Sub New(path As String)
        Uri = path.ToUri
    End Sub
    Public Overrides Function ReadStream() As IO.Stream
        Return ReadAllBytesEndpoint.ReadStream(New HttpClientOptions() With {
            .AuthorizationHeader = AuthorizationHeader
        })
    End Function
    ''' <summary>
    ''' Sends the whole byte array as one POST body to the WriteBytes endpoint.
    ''' </summary>
    Public Overrides Sub WriteBytes(bytes() As Byte)
        WriteBytesEndpoint.HttpPost(New ByteArrayContent(bytes), AuthorizationHeader)
    End Sub
    Public Overrides Sub WriteStream(stream As IO.Stream)
        ' The stream is first fully buffered into memory, then sent through WriteBytes.
        WriteBytes(stream.ToByteArray)
    End Sub
    Public Overrides Sub Delete()
        ' Delete is a POST with an empty string body.
        DeleteEndpoint.HttpPost(String.Empty.ToStringContent, AuthorizationHeader)
    End Sub
    Public Overrides Function Exists() As Boolean
        ' Existence is tested by actually opening the content through ReadStream, and
        ' ExistsEndpoint is not used. Any exception during that read yields False, and the stream
        ' is disposed at once.
        Try
            Using stream = ReadStream()
                Return stream IsNot Nothing
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Overrides Function ParentDirectory() As IDirectoryLocation
        ' Passes the backing field, not the property, so a header that came only from the current
        ' WebToken is not copied to the directory.
        Return New NorterenDirectoryLocation(Uri.DirectoryUri.ToString) With {.AuthorizationHeader = _AuthorizationHeader}
    End Function
    Public Function GetGithubFileLocation(repoHost As String) As FileLocation
        Try
            Return $"github://{repoHost.TrimSlashes}/{Path}".ToFileLocation
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Nothing to refresh here: the value cached by IsReadOnly is kept.
    ''' </summary>
    Public Overrides Sub UpdateReadOnlyState()
    End Sub
    Public ReadOnly Property ReadAllBytesEndpoint As Uri
        Get
            ' Each endpoint comes from ExtensionesDeNorterenLocation.NorterenProjectEndpoint,
            ' called with this location and the server method name.
            Return ExtensionesDeNorterenLocation.NorterenProjectEndpoint(Me, "ReadAllBytes")
        End Get
    End Property
    Public ReadOnly Property WriteBytesEndpoint As Uri
        Get
            Return ExtensionesDeNorterenLocation.NorterenProjectEndpoint(Me, "WriteBytes")
        End Get
    End Property
    Public ReadOnly Property DeleteEndpoint As Uri
        Get
            Return ExtensionesDeNorterenLocation.NorterenProjectEndpoint(Me, "Delete")
        End Get
    End Property
    Public ReadOnly Property ExistsEndpoint As Uri
        Get
            Return ExtensionesDeNorterenLocation.NorterenProjectEndpoint(Me, "Exists")
        End Get
    End Property
    Public ReadOnly Property GetIsReadOnly As Uri
        Get
            Return ExtensionesDeNorterenLocation.NorterenProjectEndpoint(Me, "IsReadOnly")
        End Get
    End Property
End Class
