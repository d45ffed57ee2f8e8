' Endpoints for one named connection. The data, SQL, schema and schema-less data URLs are plain
' strings beside the Uri ServerUrl, followed by user and domain details.
Imports Sydadex.Sql

<SDL("SERVER ENDPOINTS")>
Public Interface IServerEndpoint
    Property ServerUrl As Uri
    Property ConnectionName As String
    Property DataUrl As String
    Property SqlUrl As String
    Property DataWithoutSchematUrl As String
    Property SchemaUrl As String
    Property User As AuthenticatedUser

    Property ServerDomainName As String
    Property IisUserDomainName As String
    Property BellaLinMinimumSupportedVersion As String
End Interface
