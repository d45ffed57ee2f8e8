Imports Sydadex.Sql
Imports System.Data.Common
Imports System.Data

''' <summary>
''' Owns the command it wraps. Disposing this object disposes the command, but not the
''' connection the command uses.
''' </summary>
Public Class DbExecutionCommand
    Implements IExecutionCommand

    Private ReadOnly DbCommand As DbCommand

    Private ReadOnly Request As SqlExecutionRequest

    Sub New(dbCommand As DbCommand, request As SqlExecutionRequest)
        Me.DbCommand = dbCommand
        Me.Request = request
    End Sub

    Public Function ExecuteReader(behavior As CommandBehavior, engine As EngineContext) As IDataReader Implements IExecutionCommand.ExecuteReader
        ' A missing engine or a zero timeout gives 0, which means the reader waits without a
        ' time limit.
        DbCommand.CommandTimeout = If(engine?.Timeout.NullIfZero, 0)
        Return DbCommand.ExecuteReader(behavior)
    End Function

    Public Function ExecuteNonQuery(engine As EngineContext) As Integer Implements IExecutionCommand.ExecuteNonQuery
        ' The engine is not used here. The command keeps whatever timeout it already had.
        Return DbCommand.ExecuteNonQuery
    End Function

    Public Sub Cancel() Implements IExecutionCommand.Cancel
        DbCommand.Cancel()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            DbCommand.Dispose()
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
