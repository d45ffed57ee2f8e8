' Defines three replication modes numbered 0 to 2, and maps deploy records with an identity
' integer key, date, version and hash to LogDatabase's Deploys table.
Imports Sydadex.Sql

Public Enum ReplicationMode As Integer
    Always = 0
    OnlyIfModified = 1
    OnlyIfNotExists = 2
End Enum

<TableName(GetType(LogDatabase), "Deploys")> _
Public Interface ILogDatabaseDeploy
    <PrimaryKey(PkType.Identity, 0)>
    Property DeployCode As Integer
    Property [Date] As Date
    Property Version As String
    Property DeployHash As String
End Interface
