''' <summary>
''' Row shape for the Requests table of the log database. It holds one record per request, keyed by
''' an identity IdRequest, with host, path, start and end times, duration in milliseconds, user,
''' status code and remote IP.
''' </summary>
<Sql.TableNameAttribute(GetType(LogDatabase), "Requests")>
Public Interface IRequestEntity
    <Sql.PrimaryKey(Sydadex.Sql.PkType.IdentityIdentifier, 0)>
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
