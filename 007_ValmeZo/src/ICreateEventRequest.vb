' Describes a request carrying a set of events, plus flags for forced update, deletion and status
' handling.
Imports Sydadex.Sql

<SDL("CREATE EVENT REQUEST")>
Public Interface ICreateEventRequest
    Property SecretKey As String
    Property ParentEventCode As String
    Property Events As IEnumerable(Of INorterenEvent)
    Property ForceUpdate As Boolean
    Property Delete As Boolean
    Property StatusMode As EventStatusMode
End Interface
