' A disposable connection that builds an execution command from an SQL request.
#Region "Imports"

#End Region

Public Interface IDataConnection
    Inherits IDisposable

    Function ExecutionCommand(req As SqlExecutionRequest) As IExecutionCommand


End Interface
