' Read-only snapshot of a server: base address, startup time, user, machine and OS, version and
' architecture, HTTPS redirection, logging state, bindings, and Active Directory forest, domain
' and root path. Every member is ReadOnly, so implementers fill it and consumers only read it.
' StartupTime and LogDataBase are strings, unlike VersionDate, which is a Date, and the
' IDataSource used for the log database in IServerConfiguration.
Imports Sydadex.Sql

<SDL("SERVER CONFIGURATION")>
Public Interface IServerInfo
    ReadOnly Property BaseUri As Uri
    ReadOnly Property StartupTime As String
    ReadOnly Property User As AuthenticatedUser
    ReadOnly Property ComputerName As String
    ReadOnly Property Version As String
    ReadOnly Property VersionDate As Date
    ReadOnly Property RenreVoVersion As String
    ReadOnly Property DeviceGuid As String
    ReadOnly Property Arquitecture As String
    ReadOnly Property OSFullName As String

    ReadOnly Property UseHttpsRedirection As Boolean

    ReadOnly Property IsLogEnabled As Boolean
    ReadOnly Property LogDataBase As String
    ReadOnly Property LogDatabaseStatus As String
    ReadOnly Property LogsUrl As Uri

    ReadOnly Property Bindings As IEnumerable(Of IBindingInfo)

    ReadOnly Property Forest As String
    ReadOnly Property ComputerDomain As String
    ReadOnly Property ActiveDirectoryRootPath As String
End Interface
