' Result of a request: a message plus an untyped data payload.
Imports Sydadex.Sql

<SDL("RequestResult")>
Public Interface IRequestResult

    Property Message As String
    Property Data As Object
End Interface
