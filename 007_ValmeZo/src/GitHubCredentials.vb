' Holds a named GitHub token and its type as vendor credentials. The token is required and marked
' for encrypted JSON and encrypted serialization. The one-argument constructor sets only the
' token.
Imports System.ComponentModel.DataAnnotations
Imports Sydadex.Sql

<Image(Images16.GitHub, Images32.GitHub)>
Public Class GitHubCredentials
    Implements IVendorCredentials, IGitHubToken

    <Required> Public Property Name As String Implements IVendorCredentials.Name

    <Required>
    <JsonEncrypted>
    <SerializeEncryptedAttrribute>
    Public Property Token As String Implements IGitHubToken.Token
    <Required> Public Property TokenType As GithubTokenType Implements IGitHubToken.TokenType

    Sub New()

    End Sub

    Sub New(token As String)
        MyClass.Token = token
    End Sub

End Class
