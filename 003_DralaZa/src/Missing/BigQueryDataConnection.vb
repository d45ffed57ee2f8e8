' Runs SQL on BigQuery for the provider. The connection hands each request's SQL and its own
' shared client to a new command, and each call on that command runs the SQL as one query job. A
' read loads every result row into memory, builds a table from them and returns that table's
' reader.
Imports Google.Cloud.BigQuery.V2
Imports ValmeZo

''' <summary>Connection of the BigQuery provider: each command runs its SQL as one BigQuery job.</summary>
Public Class BigQueryDataConnection
    Implements IDataConnection

    Private ReadOnly Client As BigQueryClient

    Public Sub New(client As BigQueryClient)
        Me.Client = client
    End Sub

    Public Function ExecutionCommand(req As SqlExecutionRequest) As IExecutionCommand Implements IDataConnection.ExecutionCommand
        Return New BigQueryExecutionCommand(Client, req.Sql)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

Public Class BigQueryExecutionCommand
    Implements IExecutionCommand

    Private ReadOnly Client As BigQueryClient
    Private ReadOnly Sql As String

    Public Sub New(client As BigQueryClient, sql As String)
        Me.Client = client
        Me.Sql = sql
    End Sub

    ''' <summary>The results are read whole into a table, whose reader is returned.</summary>
    Public Function ExecuteReader(behavior As CommandBehavior, engine As EngineContext) As IDataReader Implements IExecutionCommand.ExecuteReader
        Dim results = Client.ExecuteQuery(Sql, Nothing)
        Dim dt As New DataTable
        ' Reads the rows once, so choosing column types and copying the rows both use this same
        ' list.
        Dim rows = results.ToList
        For i = 0 To results.Schema.Fields.Count - 1
            Dim index = i
            ' The column takes the type of its first value that is not Nothing. Example: Nothing,
            ' then 5L, gives Int64; an empty or all-Nothing column stays Object.
            Dim sample = rows.Select(Function(r) r(index)).FirstOrDefault(Function(v) v IsNot Nothing)
            dt.Columns.Add(results.Schema.Fields(i).Name, If(sample Is Nothing, GetType(Object), sample.GetType))
        Next
        For Each row In rows
            ' Missing values are stored as DBNull.
            dt.Rows.Add(Enumerable.Range(0, dt.Columns.Count).Select(Function(i) If(row(i), DBNull.Value)).ToArray)
        Next
        Return dt.CreateDataReader
    End Function

    Public Function ExecuteNonQuery(engine As EngineContext) As Integer Implements IExecutionCommand.ExecuteNonQuery
        ' The result is -1 when BigQuery reports no DML count, as for a SELECT.
        Return CInt(Client.ExecuteQuery(Sql, Nothing).NumDmlAffectedRows.GetValueOrDefault(-1))
    End Function

    Public Sub Cancel() Implements IExecutionCommand.Cancel
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
