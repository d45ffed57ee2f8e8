' Holds an issuer name and the URL of its JSON Web Key Set, and checks tokens against both. The
' key set is downloaded on first use and cached in _PublicKey, which subclasses may clear to force
' a fresh download.
Imports ValmeZo
Imports Sydadex.Sql
Imports Microsoft.IdentityModel.Tokens

Public MustInherit Class AuthenticationIssuer

    Public Sub New(issuer As String, publicKey As Uri)
        Me.Issuer = issuer
        PublicKeyUri = publicKey
    End Sub

    Public ReadOnly Property PublicKey As JsonWebKeySet
        Get
            ' Only the first read of the property performs the download; later reads return the
            ' cached set.
            If _PublicKey Is Nothing Then
                Dim a = ExtensionesDeUriHttp.DownloadString(PublicKeyUri)
                _PublicKey = New JsonWebKeySet(a)
            End If
            Return _PublicKey
        End Get
    End Property
    Public ReadOnly PublicKeyUri As Uri
    Public ReadOnly Issuer As String
#Disable Warning IDE0044 ' Add readonly modifier
    Protected _PublicKey As JsonWebKeySet
#Enable Warning IDE0044 ' Add readonly modifier

    Public Overridable Function IsValid(token As String) As Boolean
        ' A Nothing token returns False without downloading the keys.
        Return If(token, Nothing) IsNot Nothing AndAlso JsonWebTokens.IsValidToken(token, Issuer, Me.PublicKey)

    End Function

    Public Function IsValid(token As ConcatAuthorization) As Boolean
        Return IsValid(token?.AccesToken)
    End Function

    Public Function GetUser(token As ConcatAuthorization) As AuthenticatedUser
        ' A user is built only for a valid access token, with the username taken from that token.
        ' Otherwise the result is Nothing.
        If IsValid(token) Then
            Return New AuthenticatedUser With {.Username = token.Username, .Mode = SydadexAuthenticationMode.Amazon}
        End If
        Return Nothing
    End Function


End Class
