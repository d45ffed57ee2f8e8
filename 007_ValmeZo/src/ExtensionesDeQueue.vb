' Lazily dequeues one item per step of Range(number, number), stopping early once the queue
' empties. Nothing is removed until the result is enumerated.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeQueue
	<Extension>
	Public Iterator Function DequeueChunk(Of T)(q As Queue(Of T), number As Integer) As IEnumerable(Of T)
		For Each i In Range(number, number)
			Yield q.Dequeue()
			If q.IsEmpty Then Exit For
		Next
	End Function
End Module
