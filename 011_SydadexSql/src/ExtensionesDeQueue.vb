Imports System.Runtime.CompilerServices

Module ExtensionesDeQueue

    <Extension>
    Public Function PeekIfNotEmpty(Of T)(ByVal queue As Queue(Of T)) As T
        ' Returns the default of T when empty, so for value types an empty queue cannot be told
        ' apart from a stored default value.
        If queue.Count = 0 Then Return Nothing
        Return queue.Peek
    End Function

    ''' <summary>
    ''' Saltea los elementos en blanco y retorna el primer elemento encontrado.
    ''' Si no existe, regresa Nothing.
    ''' No modifica la queue.
    ''' </summary>
    <Extension>
    Public Function PeekNextNotEmpty(ByVal queue As Queue(Of String)) As String
        For i As Integer = 0 To queue.Count - 1
            Dim elem = queue.ElementAt(i)
            If Not elem.IsWhitespaceLine Then Return elem
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Retorna los primeros elementos de la queue, según el 'size' especificado
    ''' </summary>
    <Extension>
    Public Iterator Function DequeueChunk(Of T)(ByVal queue As Queue(Of T), ByVal size As Integer) As IEnumerable(Of T)
        Dim i As Integer = 1
        ' The iterator is lazy: items are dequeued only as the caller enumerates, and stopping
        ' early leaves the rest queued. A size of zero or less yields nothing.
        While Not queue.IsEmpty And i <= size
            Yield queue.Dequeue
            i += 1
        End While
    End Function

End Module
