' Uses a data source as the log database and reports whether its structure matches the current
' deployment. The initializer stores a deploy record with the date, the entry assembly version and
' the deploy hash. IsDataModelUpdated compares the newest stored hash with the current one. Status
' turns that check and the connection state into a message.
Imports Sydadex.Sql

Public Class LogDatabase
    Inherits Database
    Public Sub New(ds As Sydadex.Sql.IDataSource)
        Connection = ds
    End Sub
    <Initialize>
    Public Shared Sub InitializeDatabase(database As Database)
        Dim NewDeploy = database.CreateEntity(Of LogDatabaseDeploy)(Nothing)
        NewDeploy.Date = Date.Now
        ' Under testing, the date is fixed so the stored record does not depend on the clock.
        If CurrentDomain.IsTesting Then NewDeploy.Date = #1/1/2010#
        NewDeploy.Version = EntryAssembly.AssemblyVersion.ToString
        NewDeploy.DeployHash = DatabaseType.DeployHash
        NewDeploy.AcceptChanges()
    End Sub

    Public ReadOnly Property Status As String
        Get
            Dim ds = Connection
            Dim ErrorStatus = ds.ConnectionError
            If ds Is Nothing Then Return Language.Literals.TheConnectionToTheLogDatabaseHasNotBeenConfigured
            If ErrorStatus.IsNullOrEmpty = False Then Return ErrorStatus
            If IsDataModelUpdated Then Return Language.Literals.TheLogDatabaseIsAccessibleAndHasTheCorrectStructure
            Return Language.Literals.TheLogDatabaseDoesNotHaveTheExpectedStructure
        End Get
    End Property

    Public ReadOnly Property IsDataModelUpdated As Boolean
        Get
            ' If reading the deploy records fails, the result is Nothing, so the model counts as
            ' not updated.
            Dim HashMD5 As String = [Try](Of String)(Function() GetEntities(Of LogDatabaseDeploy)(Nothing).OrderByDescending(Function(d) d.Date).FirstOrDefault?.DeployHash, Nothing)
            Return HashMD5 IsNot Nothing AndAlso HashMD5 = DatabaseType.DeployHash
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseType As DatabaseType
        Get
            Return GetType(LogDatabase)
        End Get
    End Property

End Class
