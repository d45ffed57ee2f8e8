' Holds the JSON settings of an API key authentication: an optional description left out when
' null, the key name, and where the key goes, header by default.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<SDL("API KEY AUTHENTICATION")>
Public Class ApikeyAuthentication
    Inherits ApiAuthentication

    <JsonPropertyName("description"), JsonIgnore(Condition:=JsonIgnoreCondition.WhenWritingNull)>
    Public Property Description As String
    <JsonPropertyName("name")>
    Public Property Name As String
    <JsonPropertyName("in")>
    Public Property [In] As String = "header"

End Class
