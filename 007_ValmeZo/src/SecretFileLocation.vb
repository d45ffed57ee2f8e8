' Represents a read-only file behind the 'secret' protocol, addressed by a Uri whose anchor
' carries the expected secret key. ReadStream fetches the raw content from the NorterenSecret
' endpoint, sending the full Uri string in the x-secret header. ReadSecret instead maps the Uri to
' the github protocol and reads the file's text. It then compares the 'secret' value in the file's
' YAML header with the anchor. Exists reports whether a stream can be opened. IsReadOnly is always
' True and UpdateReadOnlyState does nothing.
Imports Sydadex.Sql

''' <summary>
''' Fichero mantenido por la aplicación y recuperado de una ubicación segura.
''' </summary>
<MarkAttribute(CustomProtocols.secret)>
Public Class SecretFileLocation
    Inherits FileLocation

    Public Const SecretHeaderName As String = "x-secret"
    Public Const SecretPropertyName As String = "secret"

    Public Sub New(path As String)
        Uri = path.ToUri()
    End Sub

    Public Overrides ReadOnly Property FileName As String
        Get
            Return Uri.GetFilename()
        End Get
    End Property

    Public Overrides ReadOnly Property Localizator As String
        Get
            Return Uri.ToString()
        End Get
    End Property

    Public Overrides Function ReadStream() As System.IO.Stream
        Return ValmeZo.Uris.NorterenSecret.ReadStream(New HttpClientOptions() With {.AdditionalHeaders = New Dictionary(Of String, String) From {{SecretHeaderName, Localizator}}})
    End Function

    Public Overrides Function Exists() As Boolean
        Try
            ' Any exception from ReadStream yields False, and the probe stream is disposed right
            ' away.
            Using stream = ReadStream()
                Return stream IsNot Nothing
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Sub Delete()
        Throw New NotImplementedException()
    End Sub

    Public Overrides Function ParentDirectory() As IDirectoryLocation
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property SecretKey As String
        Get
            ' The key is the Uri fragment without its leading '#', e.g. a Uri ending in #abc gives
            ' abc. No fragment gives Nothing, which ReadSecret rejects.
            Dim anchor = Uri.GetAnchor()
            If anchor.IsNullOrEmpty() Then
                Return Nothing
            End If
            Return anchor.TrimStart("#"c)
        End Get
    End Property

    Private _Uri As System.Uri
    Public Property Uri As System.Uri
        Get
            Return _Uri
        End Get
        Set(value As System.Uri)
            _Uri = value
        End Set
    End Property

    ''' <summary>
    ''' The conversion to a github location and the token check both come before any read is
    ''' attempted; if either fails, this throws.
    ''' </summary>
    Public Function ReadSecret() As String
        Dim github As FileLocation = GithubFileLocation
        If github Is Nothing Then
            Throw New CommonNorterenException($"{Language.Literals.InvalidOrUnrecognizedUriFormat}: {Uri.ToString}.")
        End If
        If Config.Common.GitHubToken Is Nothing Then
            Throw New CommonNorterenException(Language.Literals.CredentialsNotAvailable)
        End If

        ' The file is read and its header value extracted before the key checks. The checks then
        ' run in this order: missing key, missing header value, mismatch.
        Dim secret As String = github.TryReadAllText()
        Dim developer = secret.YamlHeader().YamlValue(Of String)(SecretPropertyName)
        If SecretKey Is Nothing Then
            Throw New CommonNorterenException(Language.Literals.SecretKeyNotSpecified)
        End If
        If developer Is Nothing Then
            Throw New CommonNorterenException(Language.Literals.TheFileDoesNotExistsOrItIsNotAccessible)
        End If
        If developer <> SecretKey Then
            Throw New CommonNorterenException(Language.Literals.InvalidSecretKey)
        End If

        Return secret
    End Function


    Public Overrides Sub WriteStream(stream As System.IO.Stream)
        Throw New NotImplementedException
    End Sub

    Public Overrides Sub UpdateReadOnlyState()
    End Sub

    ''' <summary>
    ''' Devuelve una <see cref="FileLocation"/> que utiliza el protocolo 'github'. Puede devolver 'Nothing'  Si falla la conversión de Uri a Github.
    ''' </summary>
    Public ReadOnly Property GithubFileLocation As FileLocation
        Get
            Try
                ' Swaps the scheme to github and drops the anchor, so the key stays out of the
                ' address used for fetching. Any exception during conversion falls through to
                ' Nothing.
                Return Uri.ChangeProtocol(CustomProtocols.github.ToString()).RemoveAnchor().ToString().ToFileLocation
            Catch ex As Exception
                ' No hacemos nada, devolvemos Nothing
            End Try
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return True
        End Get
    End Property

End Class
