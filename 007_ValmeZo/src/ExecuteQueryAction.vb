' Runs one query and hands its DataTable to a caller exactly once. Invoke stores the table and
' tags it with the statement text. GetData then returns the table and clears the action, so any
' later call throws. Get and the shared Execute wrap this for callers: they can swap the engine's
' connection, run the action through the engine and return the table.
Imports Sydadex.Sql

Public Class ExecuteQueryAction
    Inherits EngineAction

    Friend Statement As IQueryStatement
    Private Result As DataTable
    Private Done As Boolean = False

    Public Sub New(ByVal query As IQueryStatement)
        Statement = query
    End Sub

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        Me.Result = ExecuteQuery(engine)
        Me.Result.SetExtendedProperty(Of String)(ExtensionesDeDataTable.TableExtendeProperties.RenreVo, Me.Statement.RenreVo)
    End Sub

    Private Function ExecuteQuery(ByVal engine As EngineContext) As DataTable
        ' The statement is labelled with the query name of the engine's last stack entry. The
        ' label is Nothing when the engine, the stack or the entry is missing.
        Me.Statement.Description = engine?.Stack?.LastOrDefault?.QueryName
        Dim Result As DataTable = Me.Statement.ExecuteQuery(engine)
        If Result.HasPartialResults Then Me.Logger.WriteImportantInfo(Language.Literals.ShowingPartialResults)
        Return Result
    End Function

    Public Function GetData() As DataTable
        ' After the first call, the table and the statement are released and Done blocks any
        ' further call.
        If Me.Done Then Throw New NotExpectedException(Language.Literals.ThisResultHasBeenObtainedBefore)
        Dim Result As DataTable = Me.Result
        Me.Result = Nothing
        Me.Statement = Nothing
        Me.Done = True
        Return Result
    End Function

    ''' <summary>The data source the query runs on; the engine's connection when Nothing.</summary>
    Public Property Connection As IDataSource

    ''' <summary>Runs the query (on Connection when set) and hands over its table.</summary>
    Public Function [Get](engine As EngineContext) As DataTable
        Dim previous = engine.Connection
        ' The engine's connection is swapped only for this run and restored in Finally, even when
        ' execution throws. GetData runs after the connection has been restored.
        If Me.Connection IsNot Nothing Then engine.Connection = Me.Connection
        Try
            engine.Execute(Me)
        Finally
            engine.Connection = previous
        End Try
        Return GetData()
    End Function

    ''' <summary>Runs the query on that data source (the engine's connection when Nothing) and gives its table.</summary>
    Public Shared Function Execute(query As IQueryStatement, engine As EngineContext, connection As IDataSource) As DataTable
        Return New ExecuteQueryAction(query) With {.Connection = connection}.Get(engine)
    End Function

    Friend Shared Function ExecuteQuery(action As ExecuteQueryAction, engine As EngineContext) As DataTable
        Return action.ExecuteQuery(engine)
    End Function

End Class
