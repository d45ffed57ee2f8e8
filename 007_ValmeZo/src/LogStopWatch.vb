Imports Sydadex.Sql

''' <summary>
'''    Estadisticas del motor. Venta control para almacenar las veces
'''    y la duración de la ejecución de métodos
''' </summary>
Class StopWatches

    ''' <summary>
    ''' Timing is exclusive. Only the innermost watch runs, so each watch measures its own time
    ''' and leaves out the time spent in nested watches.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    '''    Inica un cronometro anidado
    '''    Para por el anterior
    '''    Comienza a contar desde cero el anidado
    ''' </summary>
    Private Sub Push(sw As LogStopWatch)

        ' Count rises on every start, including each re-entry of the same watch.
        sw.Count += 1
        ' The outer watch is paused while the nested one runs.
        If Not Me.Stack.IsEmpty() Then Me.Stack.Peek.Stop()
        Me.Stack.Push(sw)
        sw.Start()
    End Sub

    ''' <summary>
    '''    Obtiene el anterior y lo reanuda
    ''' </summary>
    Private Sub Pop(sw As LogStopWatch)

        sw.Stop()
        Me.Stack.Pop()
        ' The outer watch resumes once the nested one is removed.
        If Not Me.Stack.IsEmpty() Then Me.Stack.Peek.Start()
    End Sub

    ''' <summary>
    '''    Pila de cronometros
    ''' </summary>
    Public ReadOnly Property Stack As New Stack(Of LogStopWatch)

    ''' <summary>
    ''' Finally pops the watch even when the action throws, which keeps the stack balanced.
    ''' </summary>
    Public Function Start(Of T)(sw As LogStopWatch, action As Func(Of T)) As T

        Try
            Me.Push(sw)
            Return action()
        Finally
            Me.Pop(sw)
        End Try

    End Function

    ''' <summary>
    ''' Same push and pop pairing as Start, around an expression evaluation.
    ''' </summary>
    Public Function Eval(Of T)(sw As LogStopWatch, expr As IExpression, engine As EngineContext) As T

        Try
            Me.Push(sw)
            Return expr.Evaluate(Of T)(engine)
        Finally
            Me.Pop(sw)
        End Try

    End Function

End Class

''' <summary>
'''    Auxiliar para  realizar estadisticas del motor
'''    incrementa el contador cada vez que la inicia
''' </summary>
Public Class LogStopWatch : Inherits Stopwatch

    Public Sub New()
        Me.Count = 0
    End Sub

    Public Property Count As Integer

End Class
