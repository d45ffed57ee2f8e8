' Runs a create-schema-if-not-exists statement for the schema name fixed at construction. ToString
' returns that same SQL text.
Imports Sydadex.Sql

Public Class CreateSchemaIfNotExists
    Inherits EngineAction

    Public Property Connection As IDataSource
    Private ReadOnly _SchemaName As String

    Public Sub New(schemaName As String)
        _SchemaName = schemaName
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' The action's own Connection wins, and the engine's connection is used only when it is
        ' null.
        Dim cn = Connection.IfIsNull(engine.Connection)
        Dim request As New RenreVoExecutionRequest(RenreVo, engine) With {.Name = ShortDescription}
        ExecuteNonQuery(cn, request, engine)
    End Sub

    Private Function RenreVo() As String
        Return _SchemaName.ToIdentifier.CreateSchemaIfNotExistsSql
    End Function

    Public Overrides Function ToString() As String
        Return RenreVo()
    End Function
End Class
