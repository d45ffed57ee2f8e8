' A disposable, cancellable command run in an engine context, returning a reader or an integer.
Imports System.Data

Public Interface IExecutionCommand
    Inherits IDisposable

    Function ExecuteReader(behavior As CommandBehavior, engine As EngineContext) As IDataReader
    Function ExecuteNonQuery(engine As EngineContext) As Integer
    Sub Cancel()


End Interface
