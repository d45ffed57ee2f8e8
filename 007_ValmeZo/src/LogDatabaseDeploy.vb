''' <summary>
''' Holds one database deploy record, with its numeric code, its date, a version string and a hash,
''' exposed through ILogDatabaseDeploy on top of Entity.
''' </summary>
Public Class LogDatabaseDeploy
    Inherits Entity
    Implements ILogDatabaseDeploy

    Public Property DeployCode As Integer Implements ILogDatabaseDeploy.DeployCode
    Public Property [Date] As Date Implements ILogDatabaseDeploy.Date
    Public Property Version As String Implements ILogDatabaseDeploy.Version
    Public Property DeployHash As String Implements ILogDatabaseDeploy.DeployHash

End Class
