' Represents the request log database. Initialization writes a deploy row holding the assembly
' version and the current DeployHash of this database type. IsDataModelUpdated compares the newest
' deploy row's hash with that current hash, and Status turns the connection check and the
' structure check into a readable message.
Imports ValmeZo
Imports Sydadex.Sql

Public Class LogDatabase
    Inherits Database

    Public Overloads Shared ReadOnly Property DatabaseType As DatabaseType
        Get
            Return GetType(LogDatabase)
        End Get
    End Property

    Sub New(ds As IDataSource)
        Connection = ds
    End Sub

    <Initialize>
    Public Shared Sub InitializeDatabase(database As Common.Database)
        Dim ent = database.CreateEntity(Of LogDatabaseDeploy)(Nothing)
        ent.Date = DateTime.Now
        If CurrentDomain.IsTesting Then
            ' Test runs get a fixed deploy date, so stored rows do not depend on the clock.
            ent.Date = New Date(2010, 1, 1)
        End If
        ent.Version = EntryAssembly.AssemblyVersion.ToString
        ent.DeployHash = DatabaseType.DeployHash
        ' Accepting changes persists the new deploy row; without it the structure check would find
        ' no matching hash.
        ent.AcceptChanges()
    End Sub

    Public ReadOnly Property Status As String
        Get
            Dim conn = Connection
            Dim connError = conn.ConnectionError()
            ' Checks run in order: a missing connection first, then any connection error text,
            ' then whether the structure matches.
            If conn Is Nothing Then
                Return Language.Literals.TheConnectionToTheLogDatabaseHasNotBeenConfigured
            ElseIf Not connError.IsNullOrEmpty Then
                Return connError
            ElseIf IsDataModelUpdated Then
                Return Language.Literals.TheLogDatabaseIsAccessibleAndHasTheCorrectStructure
            Else
                Return Language.Literals.TheLogDatabaseDoesNotHaveTheExpectedStructure
            End If
        End Get
    End Property

    Public ReadOnly Property IsDataModelUpdated As Boolean
        Get
            ' The newest deploy row by Date decides the result. If the query fails, for example
            ' because the table is missing, Try returns Nothing, so the property reports false
            ' instead of throwing.
            Dim remoteHash = [Try](Function() GetEntities(Of LogDatabaseDeploy)(Nothing).OrderByDescending(Function(ent) ent.Date).FirstOrDefault?.DeployHash, Nothing)
            Return remoteHash IsNot Nothing AndAlso remoteHash = DatabaseType.DeployHash
        End Get
    End Property

End Class

Public Class LogDatabaseDeploy
    Inherits Entity
    Implements ILogDatabaseDeploy

    Public Property DeployCode As Integer Implements ILogDatabaseDeploy.DeployCode
    Public Property [Date] As Date Implements ILogDatabaseDeploy.Date
    Public Property Version As String Implements ILogDatabaseDeploy.Version
    Public Property DeployHash As String Implements ILogDatabaseDeploy.DeployHash
End Class
