' Validates tokens for a project-specific issuer against a fixed public key set. If validation
' fails, it drops the cached keys and tries once more, so rotated keys are picked up.
Imports ValmeZo
Imports Sydadex.Sql
Imports Microsoft.IdentityModel.Tokens

Public Class FirebaseAuthenticationIssuer
    Inherits AuthenticationIssuer

    Private Const PublicUrl As String = "https://www.googleapis.com/service_accounts/v1/jwk/securetoken@system.gserviceaccount.com"

    Public Sub New(projectId As String)
        MyBase.New($"https://securetoken.google.com/{projectId}", PublicUrl.ToUri)
    End Sub

    Public Overrides Function IsValid(token As String) As Boolean
        If MyBase.IsValid(token) Then Return True
        _PublicKey = Nothing
        Return MyBase.IsValid(token)

    End Function
End Class
