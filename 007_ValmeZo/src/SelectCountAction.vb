' Counts a table's rows by building a count query, parsing it with ParseSingle and running it as
' an ExecuteQueryAction on the chosen data source. The first cell of the first row, converted to
' Long, becomes Result. The shared Execute overloads create the action, run it through the engine
' and return Result. The table-only overload uses the engine's current connection.
Imports Sydadex.Sql

Public Class SelectCountAction
    Inherits EngineAction(Of Long)

    Public Property TableName As String
    Public Property Connection As IDataSource

    Private Sub New()
    End Sub

    Public Overloads Function SelectCount() As String

        ' The table name is inserted as given, e.g. "ventas" gives "SELECT count(*) from ventas",
        ' so quoting or schema prefixes must come with it.
        Return String.Format("SELECT count(*) from {0}", Me.TableName)
    End Function

    Protected Overrides Sub Invoke(jobEngine As EngineContext, logger As CronoLogger)

        Dim parsed As IInstruccion = ParseAction.ParseSingle(SelectCount, jobEngine)
        Dim query As New ExecuteQueryAction(DirectCast(parsed, SqlStm))
        query.Connection = Me.Connection
        ' CLng converts whatever numeric type the provider returns for count(*).
        Me.Result = CLng(query.Get(jobEngine).Rows(0)(0))
    End Sub

    Public Overloads Shared Function Execute(table As String, engine As EngineContext) As Long

        Return SelectCountAction.Execute(engine.Connection, table, engine)
    End Function

    Public Overloads Shared Function Execute(conextin As IDataSource, table As String,
                                   engine As EngineContext) As Long

        Dim ds As New SelectCountAction() With {.Connection = conextin, .TableName = table}
        engine.Execute(ds)
        ' Result is read directly instead of through Get, so the value stays on the action.
        Return ds.Result
    End Function

    Public Overrides Function ToString() As String

        Return Me.SelectCount()
    End Function

End Class
