Imports Sydadex.Sql
Imports System.Data.Common

''' <summary>
''' Owns the connection it wraps. Disposing this object disposes that connection.
''' </summary>
Public Class DbDataConnection
    Implements IDataConnection

    Private ReadOnly DbConnection As DbConnection

    Sub New(dbConnection As DbConnection)
        Me.DbConnection = dbConnection
    End Sub

    Public Function ExecutionCommand(req As SqlExecutionRequest) As IExecutionCommand Implements IDataConnection.ExecutionCommand
        Dim cmd = DbConnection.CreateCommand
        cmd.Connection = DbConnection
        cmd.CommandText = req.Sql
        ' Zero means no time limit. ExecuteReader replaces it with the engine timeout, but
        ' ExecuteNonQuery keeps it.
        cmd.CommandTimeout = 0
        Return New DbExecutionCommand(cmd, req)
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' Called with True or False alike, so the connection is disposed only once even if
            ' Dispose is called repeatedly.
            DbConnection.Dispose()
            Me.disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
