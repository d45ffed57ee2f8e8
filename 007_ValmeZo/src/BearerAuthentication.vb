' Holds the JSON settings of a bearer authentication; the scheme defaults to bearer, the format to
' JWT, and a null description is left out of output.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<SDL("BEARER AUTHENTICATION")>
Public Class BearerAuthentication
    Inherits ApiAuthentication

    <JsonPropertyName("description"), JsonIgnore(Condition:=JsonIgnoreCondition.WhenWritingNull)>
    Public Property Description As String

    <JsonPropertyName("scheme")>
    Public Property Scheme As String = "bearer"

    <JsonPropertyName("bearerFormat")>
    Public Property BearerFormat As String = "JWT"

End Class
