' Checks JSON Web Tokens against an issuer and a key set, and reads a token's claims without
' verifying it. Both methods share static state: one token handler and a per-token cache of
' decoded payloads.
Imports System.Collections.Concurrent
Imports System.IdentityModel.Tokens.Jwt
Imports ValmeZo
Imports Sydadex.Sql
Imports Microsoft.IdentityModel.Tokens

Public MustInherit Class JsonWebTokens
    Implements IStatic

    Private Shared Handler As JwtSecurityTokenHandler = New JwtSecurityTokenHandler

    Private Shared Dic As New ConcurrentDictionary(Of String, ObjectDictionary)

    Public Shared Function IsValidToken(token As String, issuer As String, publicKey As JsonWebKeySet) As Boolean

        ' Audience is ignored, the issuer must match exactly, and every key in the set is offered
        ' for every token.
        Dim TokenValidationParameters = New TokenValidationParameters() With {
           .ValidateLifetime = Not CurrentDomain.IsTesting, 'No vence en pruebas.
           .RequireSignedTokens = True,
           .ValidIssuer = issuer,
           .ValidateIssuerSigningKey = True,
           .ValidateIssuer = True,
           .ValidateAudience = False,
           .IssuerSigningKeyResolver = Function(s, securityToken, identifier, parameters) publicKey.Keys
       }

        Try
            Dim ValidatedToken As New JwtSecurityToken
            Handler.ValidateToken(token, TokenValidationParameters, ValidatedToken)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Shared Function GetPayload(token As String) As ObjectDictionary
        If token Is Nothing Then Return New ObjectDictionary
        ' Cached by the raw token string, including the empty result of a failed decode; Nothing
        ' never reaches the cache.
        Return Dic.GetOrAdd(token, Function()
                                       Try
                                           ' The payload is the second dot-separated segment, so a
                                           ' token with no dot throws here and yields an empty
                                           ' dictionary.
                                           Dim Payload = token.Split(".").ElementAt(1)
                                           Dim json = Payload.DecodeBase64
                                           Dim ReturnValue = json.JsonToDictionary
                                           Return ReturnValue
                                       Catch
                                           Return New ObjectDictionary
                                       End Try
                                   End Function)
    End Function

End Class
