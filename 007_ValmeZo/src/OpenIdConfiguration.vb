' Models an OpenID Connect discovery document read with System.Text.Json, where each attribute
' maps a snake_case JSON key to a property. Read builds the discovery URL from an issuer through
' OpenIdUrl and deserializes the response into this type. A Nothing issuer makes both return
' Nothing without any request. DefaultAuthenticationScheme reuses the loaded authorization and
' token endpoints to build an OAuth2 authorization-code scheme that offers the openid scope.
Imports System.Text.Json.Serialization
Imports System.Text.Json.Nodes

Public Class OpenIdConfiguration
	Public Const OpenIdScopeName = "openid"

    <JsonPropertyName("issuer")>
    Public Property Issuer As String

    <JsonPropertyName("authorization_endpoint")>
    Public Property AuthorizationEndpoint As String

    <JsonPropertyName("end_session_endpoint")>
    Public Property EndSessionEndpoint As String

    <JsonPropertyName("jwks_uri")>
    Public Property JwksUri As String

    <JsonPropertyName("revocation_endpoint")>
    Public Property RevocationEndpoint As String

    <JsonPropertyName("token_endpoint")>
    Public Property TokenEndpoint As String

    <JsonPropertyName("userinfo_endpoint")>
    Public Property UserinfoEndpoint As String

    <JsonPropertyName("subject_types_supported")>
    Public Property SubjectTypesSupported As IEnumerable(Of String)

    <JsonPropertyName("response_types_supported")>
    Public Property ResponseTypesSupported As IEnumerable(Of String)

    <JsonPropertyName("scopes_supported")>
    Public Property ScopesSupported As IEnumerable(Of String)

    <JsonPropertyName("id_token_signing_alg_values_supported")>
    Public Property SigningAlgorithms As IEnumerable(Of String)

    <JsonPropertyName("token_endpoint_auth_methods_supported")>
    Public Property AuthMethodsSupported As IEnumerable(Of String)

    ''' <summary>
    ''' Appends the well-known discovery path to the issuer through CombineUrl and passes a Nothing
    ''' issuer straight through as Nothing.
    ''' </summary>
    Public Shared Function OpenIdUrl(ByVal issuerUrl As Uri) As Uri
        If issuerUrl Is Nothing Then Return Nothing
        Return CombineUrl(issuerUrl, ".well-known/openid-configuration")
    End Function

	Public Shared Function Read(ByVal issuerUrl As Uri) As OpenIdConfiguration
        Dim configurationUrl = OpenIdUrl(issuerUrl)
        If configurationUrl Is Nothing Then Return Nothing
		Return configurationUrl.JsonDeserialize(Of OpenIdConfiguration)()
	End Function

    ''' <summary>
    ''' Builds the nested type/flows/authorizationCode object from the current property values, so
    ''' it needs a populated instance. A Nothing endpoint becomes a JSON null there.
    ''' </summary>
    Public Function DefaultAuthenticationScheme() As JsonObject
        Return New JsonObject From {
            {"type", "oauth2"},
            {"flows", New JsonObject From {
                {"authorizationCode", New JsonObject From {
                    {"authorizationUrl", AuthorizationEndpoint},
                    {"tokenUrl", TokenEndpoint},
                    {"scopes", New JsonObject From {
                        {OpenIdScopeName, "Acceso OIDC"}
                    }}
                }}
            }}
        }
    End Function
End Class
