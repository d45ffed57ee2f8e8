Imports Sydadex.Sql

''' <summary>
''' Drops a database of the engine's connection (ExtensionesDeDataSource.DropDatabase runs it on a connection
''' without default database). The statement is RenreVo, transpiled to the connection's dialect as
''' CreateDatabase's is.
''' </summary>
Public Class DropDatabaseAction
    Inherits EngineAction

    Public ReadOnly Property DatabaseName As String

    Public Sub New(databaseName As String)
        Me.DatabaseName = databaseName
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ExecuteNonQuery(engine.Connection, Me.ToString, engine)
    End Sub

    Public Overrides Function ToString() As String
        Return $"DROP DATABASE {DatabaseName.EncorchetaSiToca}"
    End Function
End Class

''' <summary>
''' Closes every other session of a SQL Server database (its open transactions rolled back), so that a
''' restore or a drop gets it alone; the acting connection stays.
''' </summary>
Public Class DisconnectEveryoneAction
    Inherits EngineAction

    Public Property Connection As IDataSource
    Public Property DatabaseName As String

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim db = $"[{DatabaseName.Replace("]", "]]")}]"
        ExtensionesDeDataSource.ExecuteNonQuery(If(Connection, engine.Connection), $"ALTER DATABASE {db} SET SINGLE_USER WITH ROLLBACK IMMEDIATE", engine)
        ExtensionesDeDataSource.ExecuteNonQuery(If(Connection, engine.Connection), $"ALTER DATABASE {db} SET MULTI_USER", engine)
    End Sub

    Public Overrides Function ToString() As String
        Return $"DISCONNECT EVERYONE FROM {DatabaseName}"
    End Function
End Class

''' <summary>
''' Deploys a Database (Database.Deploy): creates or alters, on its connection, the table of each entity
''' type that names it in its TableNameAttribute (the same statements DatabaseType.DeployHash hashes).
''' </summary>
Public Class DeployDatabaseAction
    Inherits EngineAction

    Public ReadOnly Property Database As Database

    Public Sub New(db As Database)
        Me.Database = db
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim dbType As DatabaseType = Database.GetType
        For Each entityType In dbType.EntitiesTypes
            Database.ExecuteNonQuery(CreateOrAlterTableOf(entityType))
        Next
    End Sub

    Public Overrides Function ToString() As String
        Return $"DEPLOY DATABASE {Database.GetType.Name}"
    End Function
End Class
