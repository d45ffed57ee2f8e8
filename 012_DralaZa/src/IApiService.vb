' Describes an API service by its name, catalog location and endpoints.
Imports ValmeZo
Imports Sydadex.Sql

<SDL("API SERVICE")>
Public Interface IApiService
    Property Name As String
    Property CatalogLocation As IFileLocation
    Property Endpoints As IEnumerable(Of ApiEndpoint)
End Interface
