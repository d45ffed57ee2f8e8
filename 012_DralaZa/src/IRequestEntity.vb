' Maps one record per request to LogDatabase's Requests table, keyed by an identity Long. Each
' record holds the host, path, start and end times, duration, authentication mode, username,
' status code and remote IP.
Imports Sydadex.Sql

<TableName(GetType(LogDatabase), "Requests")> _
Public Interface IRequestEntity
    <PrimaryKey(PkType.Identity, 0)>
    Property IdRequest As Long

    Property Host As String

    Property Path As String

    Property StartTime As Date

    Property EndTime As Date

    Property MsDuration As Integer

    Property AuthenticationMode As String

    Property Username As String

    Property StatusCode As Integer

    Property RemoteIP As String
End Interface
