Imports System.Collections.Concurrent
Imports Sydadex.Sql

Public MustInherit Class ParallelWhile
    Implements IStatic

    ''' <summary>
    ''' ejecuta condition mientras con la condicion devuelve True e incluye al hilo en ejecucion del while, y devuelve
    ''' True, solo en el sw_bag.TryTake(item)
    ''' </summary>
    ''' <param name="condition">mientras que gobierna el while</param>
    Private Shared Iterator Function IterateUntil(condition As Func(Of Boolean)) As IEnumerable(Of Boolean)

        ' Parallel.ForEach pulls from this sequence, so the condition is checked again each time a
        ' worker asks for more work.
        Do While condition.Invoke

            Yield True

        Loop

    End Function

    Public Shared Sub WhileList(Of T)(source As ConcurrentStack(Of T), action As Action(Of T))

        ' The bag counts items still being processed, so the loop does not end while an action may
        ' still push new items onto the stack.
        Dim sw_bag As New ConcurrentBag(Of T)

        ' Workers that find the stack empty while items are in flight loop round and check again.
        Parallel.ForEach(IterateUntil(Function() source.Count > 0 OrElse sw_bag.Count > 0), Sub(ignoredBoolean As Boolean)

                                                                                                Dim item As T = Nothing

                                                                                                If source.TryPop(item) Then

                                                                                                    sw_bag.Add(item)
                                                                                                    action.Invoke(item)
                                                                                                    ' TryTake may remove a different item; only the
                                                                                                    ' count matters.
                                                                                                    sw_bag.TryTake(item)

                                                                                                End If

                                                                                            End Sub)

    End Sub

End Class
