' Empties or removes a table according to a CleanTableMode. The shared Execute overloads build the
' action and run it through the engine, using the engine's own connection when none is passed, and
' Invoke turns the mode into SQL.
Imports Sydadex.Sql

Public Class CleanTableAcion
    Inherits EngineAction

    Public Property TableName As String
    Public Property CleanMode As CleanTableMode
    Public Property Connection As IDataSource

    Private Sub New()
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim sql As String
        Dim table = TableName.ToIdentifier

        ' Modes not listed here throw NotImplementedException. None yields no SQL, so nothing
        ' runs.
        Select Case CleanMode
            Case CleanTableMode.Delete
                sql = table.DeleteTableSql(Nothing)
            Case CleanTableMode.Drop
                sql = table.DropTableIfExistsSql
            Case CleanTableMode.Truncate
                sql = table.TruncateTableSql
            Case CleanTableMode.None
                sql = Nothing
            Case Else
                Throw New NotImplementedException
        End Select

        ' Drop ignores the generated SQL and lets the connection drop the table together with the
        ' foreign keys that reference it.
        If CleanMode = CleanTableMode.Drop Then
            Connection.DropTableWithReferencedFk(table)
        ElseIf sql IsNot Nothing Then
            Connection?.WaitConnection(Logger, 3)
            engine.WriteText(sql)
            ExecuteNonQuery(Connection, sql, engine)
        End If
    End Sub

    Public Shared Sub Execute(tableName As String, cleantablemode As CleanTableMode, engine As EngineContext)
        Execute(tableName, cleantablemode, engine.Connection, engine)
    End Sub

    Public Shared Sub Execute(tableName As String, cleantablemode As CleanTableMode, conn As IDataSource, engine As EngineContext)
        ' A mode whose value is zero creates no action at all.
        If cleantablemode <> 0 Then
            engine.Execute(New CleanTableAcion() With {.TableName = tableName, .CleanMode = cleantablemode, .Connection = conn})
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return CleanMode.DescriptionAttribute()
    End Function
End Class
