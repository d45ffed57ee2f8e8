' Helpers for running delegates: retry with a delay, poll a condition, swallow and report
' exceptions, drain a shared queue with several tasks, and start work without waiting for it.
Imports System.Runtime.CompilerServices
Imports System.Collections.Concurrent
Imports Sydadex.Sql

Public Module ExtensionesDeSystemAction

    <Extension()>
    Public Sub TryInvokeManyTimes(action As System.Action, Optional tries As Integer = 1, Optional msDelay As Integer = 1000)
        Try
            action.Invoke
        Catch ex As Exception
            ' tries counts the total attempts; with tries = 3 the action runs at most three times
            ' with two delays, and the last exception is wrapped.
            If tries = 1 Then
                Throw New SydadexException(Language.Literals.CouldNotExecuteActionCorrectlyMaxIterationCount, ex, False)
            Else
                msDelay.MiliseconsToTimeSpan.Sleep
                action.TryInvokeManyTimes(tries - 1, msDelay)
            End If
        End Try
    End Sub

    <Extension()>
    Public Sub WaitUntilTrue(predicate As Func(Of Boolean))
        ' Polls every 100 ms with no timeout, blocking the calling thread.
        Do Until predicate.Invoke
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    <Extension()>
    Public Function SurroundWithTry(action As System.Action) As System.Action
        Return Sub()
                   Try
                       action.Invoke
                   Catch ex As Exception
                       ' The exception is handed to ExcepcionSilenciosa and not rethrown.
                       ex.ExcepcionSilenciosa
                   End Try
               End Sub
    End Function

    <Extension()>
    Sub ExecuteParallel(actions As IEnumerable(Of System.Action), Optional degreeOfParallelism As Integer = 10)
        Dim queue As New ConcurrentQueue(Of System.Action)(actions)
        Dim actionExecute As System.Action =
            Sub()
                Dim action As System.Action = Nothing
                ' All workers share one queue, and each worker stops once the queue is empty.
                While queue.TryDequeue(action)
                    action.Invoke
                End While
            End Sub

        ' WaitAll blocks until every worker ends; an exception in an action stops only that worker
        ' and is raised as an AggregateException.
        Task.WaitAll(degreeOfParallelism.Range(0).Select(Function(index) Task.Run(actionExecute)).ToArray)
    End Sub


#Disable Warning BC42350
    <Extension()>
    Public Async Sub RunInBackground(action As System.Action)
        Await Task.Run(action)
    End Sub
#Enable Warning BC42350

End Module
