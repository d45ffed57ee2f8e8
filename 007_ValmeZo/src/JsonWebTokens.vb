' Checks JSON Web Tokens against an issuer and a public key set, and reads their payload claims.
' Payloads are cached per token string in a shared concurrent dictionary.
Imports System.Collections.Concurrent
Imports System.IdentityModel.Tokens.Jwt
Imports System.Security.Claims
Imports Microsoft.IdentityModel.Tokens
Imports Sydadex.Sql

Public MustInherit Class JsonWebTokens
    Implements IStatic

    Private Shared Handler As New JwtSecurityTokenHandler
    Private Shared Dic As New ConcurrentDictionary(Of String, ObjectDictionary)

    Public Shared Function IsValidToken(token As String, issuer As String, publicKey As JsonWebKeySet) As Boolean

        Dim validationParameters = New TokenValidationParameters With {
                .ValidateLifetime = Not CurrentDomain.IsTesting,
                .RequireSignedTokens = True,
                .ValidIssuer = issuer,
                .ValidateIssuerSigningKey = True,
                .ValidateIssuer = True,
                .ValidateAudience = False,
                .IssuerSigningKeyResolver = Function(s, securityToken, identifier, parameters) publicKey.Keys
            }

        Try
            Dim validatedToken As New JwtSecurityToken
            Handler.ValidateToken(token.OnlyToken(), validationParameters, validatedToken)
            Return True

        Catch ex As Exception
            ' Any failure, such as a bad signature, a wrong issuer or a malformed token, is
            ' reported as False rather than thrown.
            Return False
        End Try

    End Function

    Public Shared Function GetPayload(token As String) As ObjectDictionary

        ' Null cannot be a ConcurrentDictionary key, so it is answered here without caching.
        If token Is Nothing Then Return New ObjectDictionary

        Return Dic.GetOrAdd(token, Function()

                                       Try
                                           ' The second dot-separated part of a JWT is its Base64
                                           ' payload. A token that fails to decode caches an empty
                                           ' dictionary.
                                           Return token.Split(".").ElementAt(1).DecodeBase64().JsonToDictionary()
                                       Catch ex As Exception
                                           Return New ObjectDictionary
                                       End Try

                                   End Function)

    End Function

End Class
