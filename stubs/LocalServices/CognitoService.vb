' Local replacement (stubs/LocalServices): a plain stand-in for the Cognito sign-in the code does (a sign-in
' service is not rebuilt), written from the callers (CognitoUserPool/AuthenticationIssuer: the issuer's
' OpenID discovery document and key set; CognitoApplicationClient/DesktopOAuthFlow: login, oauth2/token with
' the authorization_code and refresh_token grants, oauth2/userInfo, logout). Its login page signs in one
' local user (UserName/Email) at once and redirects to the redirect_uri with a code; the tokens are JWTs
' signed with a key made at start. Issuer: {base}cognito/idp/{poolId}; hosted domain: {base}cognito/auth/.
Imports System.Security.Cryptography

Public Class CognitoService
    Private ReadOnly Server As HttpServer
    Private ReadOnly Key As RSA = RSA.Create(2048)
    Private Const KeyId As String = "local-1"
    Private ReadOnly Codes As New Dictionary(Of String, String)
    Private ReadOnly RefreshTokens As New Dictionary(Of String, String)
    Private ReadOnly Lock As New Object

    Public Property UserName As String = "local-user"
    Public Property Email As String = "local-user@localhost"
    ''' <summary>Pool whose issuer signs the tokens: the last one whose discovery document was read.</summary>
    Public Property PoolId As String = "local"

    Public Sub New(server As HttpServer)
        Me.Server = server
    End Sub

    Public Function IssuerUri(poolId As String) As String
        Return $"{Server.BaseUri}cognito/idp/{poolId}"
    End Function

    Private Function AuthUri(path As String) As String
        Return $"{Server.BaseUri}cognito/auth/{path}"
    End Function

    Public Function Handle(req As LocalRequest) As LocalResponse
        Dim s = req.Segments
        SyncLock Lock
            If s.Length >= 4 AndAlso s(0) = "idp" AndAlso s(2) = ".well-known" Then
                If s(3) = "openid-configuration" Then
                    PoolId = s(1)
                    Return LocalResponse.FromJson(New JsonObject From {
                        {"issuer", IssuerUri(s(1))}, {"authorization_endpoint", AuthUri("oauth2/authorize")},
                        {"end_session_endpoint", AuthUri("logout")}, {"jwks_uri", $"{IssuerUri(s(1))}/.well-known/jwks.json"},
                        {"revocation_endpoint", AuthUri("oauth2/revoke")}, {"token_endpoint", AuthUri("oauth2/token")},
                        {"userinfo_endpoint", AuthUri("oauth2/userInfo")},
                        {"subject_types_supported", New JsonArray("public")}, {"response_types_supported", New JsonArray("code", "token")},
                        {"scopes_supported", New JsonArray("openid", "email", "phone", "profile")},
                        {"id_token_signing_alg_values_supported", New JsonArray("RS256")},
                        {"token_endpoint_auth_methods_supported", New JsonArray("client_secret_basic", "client_secret_post")}})
                End If
                If s(3) = "jwks.json" Then
                    Dim p = Key.ExportParameters(False)
                    Return LocalResponse.FromJson(New JsonObject From {{"keys", New JsonArray(New JsonObject From {
                        {"alg", "RS256"}, {"e", Base64Url(p.Exponent)}, {"kid", KeyId}, {"kty", "RSA"}, {"n", Base64Url(p.Modulus)}, {"use", "sig"}})}})
                End If
            End If
            If s.Length = 0 OrElse s(0) <> "auth" Then Return LocalResponse.NotFound
            Dim route = String.Join("/", s.Skip(1))
            Select Case route
                ' The login page signs the one local user in at once and never shows a form or
                ' asks for credentials. Real Cognito's hosted UI does show one. The redirect_uri
                ' is also not checked against registered callback URLs.
                Case "login", "oauth2/authorize"
                    If req.Query("response_type") <> "code" Then Return LocalResponse.Error(400, "unsupported_response_type")
                    Dim code = Guid.NewGuid.ToString("N")
                    ' Codes here never expire, and any code_challenge sent for PKCE is ignored.
                    ' Cognito's authorization codes are short-lived.
                    Codes(code) = $"{req.Query("client_id")} {req.Query("redirect_uri")}"
                    Dim redirect = req.Query("redirect_uri")
                    Return LocalResponse.Redirect($"{redirect}{If(redirect.Contains("?"), "&", "?")}code={code}")
                Case "logout"
                    ' Any logout_uri is followed as given. Cognito only redirects to the client's
                    ' allowed sign-out URLs.
                    Return LocalResponse.Redirect(req.Query("logout_uri"))
                Case "oauth2/token"
                    Dim form = req.Form
                    ' The client secret is never checked, whether sent by Basic auth or in the
                    ' form. Cognito requires it for app clients that have one.
                    Dim clientId = form("client_id")
                    Select Case form("grant_type")
                        Case "authorization_code"
                            Dim expected As String = Nothing
                            If Not Codes.TryGetValue(If(form("code"), ""), expected) OrElse expected <> $"{clientId} {form("redirect_uri")}" Then
                                Return LocalResponse.FromJson(New JsonObject From {{"error", "invalid_grant"}}, 400)
                            End If
                            Codes.Remove(form("code"))
                            Dim refresh = Guid.NewGuid.ToString("N")
                            RefreshTokens(refresh) = clientId
                            Dim tokens = IssueTokens(clientId)
                            tokens("refresh_token") = refresh
                            Return LocalResponse.FromJson(tokens)
                        Case "refresh_token"
                            Dim owner As String = Nothing
                            If Not RefreshTokens.TryGetValue(If(form("refresh_token"), ""), owner) OrElse owner <> clientId Then
                                Return LocalResponse.FromJson(New JsonObject From {{"error", "invalid_grant"}}, 400)
                            End If
                            Return LocalResponse.FromJson(IssueTokens(clientId))
                    End Select
                    Return LocalResponse.FromJson(New JsonObject From {{"error", "unsupported_grant_type"}}, 400)
                Case "oauth2/userInfo"
                    ' Only the signature is checked, so an expired access token is still accepted.
                    ' Cognito rejects expired tokens.
                    If req.BearerToken Is Nothing OrElse Not IsOwnToken(req.BearerToken) Then Return LocalResponse.FromJson(New JsonObject From {{"error", "invalid_token"}}, 401)
                    Return LocalResponse.FromJson(New JsonObject From {{"sub", Subject}, {"email", Email}, {"email_verified", "true"}, {"username", UserName}})
            End Select
            Return LocalResponse.NotFound
        End SyncLock
    End Function

    Private ReadOnly Property Subject As String
        Get
            Return New Guid(MD5.HashData(Encoding.UTF8.GetBytes(UserName))).ToString
        End Get
    End Property

    Private Function IssueTokens(clientId As String) As JsonObject
        Dim now = DateTimeOffset.UtcNow.ToUnixTimeSeconds
        Dim common As New JsonObject From {{"sub", Subject}, {"iss", IssuerUri(PoolId)}, {"iat", now}, {"exp", now + 3600}, {"auth_time", now}}
        Dim access = common.DeepClone.AsObject
        access("token_use") = "access" : access("client_id") = clientId : access("username") = UserName : access("scope") = "openid email phone"
        Dim id = common.DeepClone.AsObject
        id("token_use") = "id" : id("aud") = clientId : id("email") = Email : id("cognito:username") = UserName
        Return New JsonObject From {{"access_token", Sign(access)}, {"id_token", Sign(id)}, {"token_type", "Bearer"}, {"expires_in", 3600}}
    End Function

    Private Function Sign(payload As JsonObject) As String
        Dim header As New JsonObject From {{"kid", KeyId}, {"alg", "RS256"}, {"typ", "JWT"}}
        Dim unsigned = Base64Url(Encoding.UTF8.GetBytes(header.ToJsonString)) & "." & Base64Url(Encoding.UTF8.GetBytes(payload.ToJsonString))
        Dim signature = Key.SignData(Encoding.ASCII.GetBytes(unsigned), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
        Return unsigned & "." & Base64Url(signature)
    End Function

    Private Function IsOwnToken(token As String) As Boolean
        Dim parts = token.Split("."c)
        If parts.Length <> 3 Then Return False
        Return Key.VerifyData(Encoding.ASCII.GetBytes(parts(0) & "." & parts(1)), FromBase64Url(parts(2)), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
    End Function

    Private Shared Function Base64Url(bytes As Byte()) As String
        Return Convert.ToBase64String(bytes).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

    Private Shared Function FromBase64Url(text As String) As Byte()
        Dim b64 = text.Replace("-"c, "+"c).Replace("_"c, "/"c)
        Return Convert.FromBase64String(b64.PadRight(b64.Length + (4 - b64.Length Mod 4) Mod 4, "="c))
    End Function
End Class
