''' <summary>
''' Creates the named database if it does not already exist by delegating to the connection;
''' ToString returns the CreateDatabaseIfNotExistRenreVo text for the same identifier.
''' </summary>
Public Class CreateDatabaseAction
    Inherits EngineAction

    Private ReadOnly DatabaseNameIdentifier As Sql.IIdentifier

    Sub New(ByVal databaseName As String)
        Me.DatabaseNameIdentifier = databaseName.ToIdentifier
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        engine.Connection.CreateDatabaseIfNotExist(Me.DatabaseNameIdentifier, engine)
    End Sub

    Public Overrides Function ToString() As String
        Return Me.DatabaseNameIdentifier.CreateDatabaseIfNotExistRenreVo()
    End Function
End Class
