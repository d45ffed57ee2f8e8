' Describes an API endpoint by its route, data and variables.
Imports Sydadex.Sql

<SDL("API ENDPOINT")>
Public Interface IApiEndpoint
    Property Route As String
    Property Data As ApiData
    Property Variables As IEnumerable(Of ApiVariable)
End Interface
