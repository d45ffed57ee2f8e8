' Row type for one session record, keyed by its SessionGuid string. It holds release, application,
' runtime, device, licence, machine, domain and user details, with an optional EndDate.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<NonTranslatableDescription("audit.Sessions")>
Public Class AuditSession
    Implements ITableRow
    ''' <summary>
    ''' SessionGuid is the row's primary key, so each stored session needs a distinct value.
    ''' </summary>
    <PrimaryKey>
    Property SessionGuid As String
    Property IdRelease As Integer?
    Property CreationDate As Date
    Property EndDate As Date?
    Property ReleaseName As String
    Property ReleaseVersion As String
    Property ApplicationName As String
    Property ApplicationVersion As String
    Property NetCoreVersion As String
    Property DeviceGuid As String
    Property Licence As String
    Property MachineName As String
    Property Domain As String
    Property UserName As String
    Property TimeZoneIanaCode As String
End Class
