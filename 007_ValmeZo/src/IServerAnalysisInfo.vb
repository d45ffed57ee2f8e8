' Describes a server: its address and the catalog, report, save, log and info endpoints, its
' authentication mode and user, version strings, domain names and device guid. SintaxErrors
' carries a list of error strings. BellaLinMinimumSupportedVersion is kept as text rather than as
' a Version.
Imports Sydadex.Sql

<SDL("SERVER")>
Public Interface IServerAnalysisInfo

    Property Name As String
    Property ServerAddress As Uri
    Property CatalogsUrl As Uri
    Property ReportsUrl As Uri
    Property AuthenticationMode As SydadexAuthenticationMode
    Property User As AuthenticatedUser

    Property SydadexServerVersion As String

    Property ServerDomainName As String
    Property IisUserDomainName As String

    Property DeviceGuid As String
    Property SaveReportUrl As Uri
    Property LogsUrl As String
    Property InfoUrl As String

    Property SintaxErrors As IEnumerable(Of String)

    Property BellaLinMinimumSupportedVersion As String
End Interface
