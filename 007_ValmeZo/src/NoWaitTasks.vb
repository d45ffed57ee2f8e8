' Runs engine actions as background tasks, with a shared eight-slot semaphore capping how many do
' their work at once. Start gives each action its parent and a cloned engine context, then records
' the task. A failing item sets a shared failure flag and faults its task. Callers start every
' item first and then call Wait or WaitAll, which keep waiting until no new tasks appear. WaitAll
' then throws every collected fault as one AggregateException.
Imports System.Threading
Imports Sydadex.Sql

Friend Class NoWaitTasks
    Private Const DegreeOfParallelism As Integer = 8
    Private ReadOnly Semaphore As New SemaphoreSlim(DegreeOfParallelism)
    Private ReadOnly Tasks As New List(Of Task)
    Private _HasFailed As Boolean

    Public ReadOnly Property HasFailed As Boolean
        Get
            Return Volatile.Read(_HasFailed)
        End Get
    End Property

    Public Sub Start(action As EngineAction, parentAction As ExecuteWorkflowAction, engine As EngineContext, continueOnError As Boolean)
        engine = engine.Clone()
        action.ParentAction = parentAction
        Dim newTask = Task.Run(Async Function()
                                   Await Semaphore.WaitAsync()
                                   Try
                                       ' The interrupt check runs only after a slot is obtained,
                                       ' so items still queued when the parent is interrupted are
                                       ' skipped rather than run.
                                       If Not parentAction.IsInterrupted Then
                                           Me.ExecuteItem(action, parentAction, continueOnError, engine)
                                       End If
                                   Finally
                                       Semaphore.Release()
                                   End Try
                               End Function)
        SyncLock Tasks
            Tasks.Add(newTask)
        End SyncLock
    End Sub

    Private Sub ExecuteItem(action As EngineAction, parentAction As ExecuteWorkflowAction, continueOnError As Boolean, engine As EngineContext)
        Try
            parentAction.ExecuteItem(action, continueOnError, engine)
        Catch ex As Exception
            ' The exception is rethrown after the flag is set, so the task stays faulted and
            ' WaitAll can collect it.
            Volatile.Write(_HasFailed, True)
            Throw
        End Try
    End Sub

    Public Sub Wait()
        Dim skipped = 0
        Do
            Dim pending As Task()
            SyncLock Tasks
                ' Each pass takes only the tasks added since the last pass. For example, with 3
                ' tasks awaited and 2 started during that wait, Skip(3) yields those 2; a pass
                ' that finds none ends the loop.
                pending = Tasks.Skip(skipped).ToArray()
            End SyncLock
            If pending.IsEmpty Then
                Exit Do
            End If
            skipped += pending.Length
            [Try](Sub() Task.WaitAll(pending))
        Loop
    End Sub

    Public Sub WaitAll()
        Me.Wait()
        Dim exceptions = (From t In Tasks Where t.IsFaulted From e In t.Exception.Flatten().InnerExceptions Select e).ToList()
        If Not exceptions.IsEmpty Then
            Throw New AggregateException(exceptions)
        End If
    End Sub
End Class
