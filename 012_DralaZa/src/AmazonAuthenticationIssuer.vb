' Builds a token issuer from a user pool id. The COGNITO_IDP_URL variable can override the
' regional base URL, and the signing keys are read from the issuer's well-known JWKS path.
Imports ValmeZo
Imports Sydadex.Sql

Public Class AmazonAuthenticationIssuer
    Inherits AuthenticationIssuer

    Public Sub New(poolId As String)
        Me.New(GetIssuerUrl(poolId))
    End Sub

    Private Sub New(issuer As Uri)
        MyBase.New(issuer.ToString, issuer.CombineUrl(".well-known/jwks.json"))
    End Sub

    Public Shared Function GetIssuerUrl(poolId As String) As Uri
        ' The region is the text before the first underscore, so pool id "eu-west-1_abc" gives
        ' "eu-west-1".
        Dim r = poolId.Split("_").First
        Return $"{If(Environment.GetEnvironmentVariable("COGNITO_IDP_URL"), $"https://cognito-idp.{r}.amazonaws.com")}/{poolId}".ToUri
    End Function

End Class
