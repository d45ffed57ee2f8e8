' Validates tokens against one OpenID issuer and builds user records from access tokens. The
' constructor reads the issuer's configuration and downloads its key set once, so every later
' IsValid call reuses the same keys. GetDwhUser takes the id and name from the token itself and
' calls GetMail, which asks the userinfo endpoint for the email.
Imports Sydadex.Sql
Imports Microsoft.IdentityModel.Tokens

Public Class AuthenticationIssuer
Public ReadOnly Url As String
Public ReadOnly PublicKeyUri As Uri
Public ReadOnly Property PublicKey As JsonWebKeySet
Public ReadOnly Property UserinfoEndpoint As Uri
Public Sub New(issuer As Uri)
    Me.Url = issuer.ToString
    Dim openId = OpenIdConfiguration.Read(issuer)
    Me.PublicKeyUri = openId.JwksUri.ToUri
    Me._PublicKey = New JsonWebKeySet(ExtensionesDeUriHttp.DownloadString(Me.PublicKeyUri))
    ' The null-conditional leaves UserinfoEndpoint as Nothing when the configuration lists none.
    Me._UserinfoEndpoint = CType(openId.UserinfoEndpoint?.ToUri, Uri)
End Sub

Public Overridable Function IsValid(token As String) As Boolean
    If token Is Nothing Then Return False
    Return JsonWebTokens.IsValidToken(token, Me.Url, Me.PublicKey)
End Function

Public Function GetMail(accessToken As String) As String
    Dim user As String = $"Bearer {accessToken.OnlyToken}".NoTranslate
    Dim v = ExtensionesDeUriHttp.DownloadString(Me.UserinfoEndpoint, user)
    Dim json As System.Text.Json.JsonElement = v.ToJsonElement
    Dim rta = json.GetPropertyIfExists(Of String)("email")
    Return rta
End Function

Public Function GetDwhUser(accessToken As String) As DwhUser
    Dim name As String = accessToken.JwtWebTokenUserId
    ' A token without a user id yields no user, and the userinfo request is skipped.
    If name Is Nothing Then Return Nothing
    Dim fullName As String = accessToken.JwtWebTokenUserName
    Return New DwhUser With {.Name = name, .FullName = fullName, .UserEmail = Me.GetMail(accessToken)}
End Function

End Class
