' Holds the OAuth settings: client id, issuer URL and whether new users are inserted; that last
' flag is left out of JSON.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<SDL("OAUTH CONFIGURATION")>
Public Class OauthConfiguration
    Public Property ClientId As String
    Public Property IssuerUrl As Uri
    <DontSerializeDefaultValue>
    <DefaultValue(False)>
    <JsonIgnore>
    Public Property InsertNewUsers As Boolean
End Class
