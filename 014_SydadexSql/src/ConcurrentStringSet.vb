' Thread-safe set of strings built on a ConcurrentDictionary whose Boolean values are unused
' placeholders. Which keys count as duplicates depends on StringEqualityComparer.
Imports System.Collections.Concurrent
Public Class ConcurrentStringSet
    Dim Dic As New ConcurrentDictionary(Of String, Boolean)(New StringEqualityComparer)
    Public Sub New()
    End Sub
    Public Sub New(items As IEnumerable(Of String))
        AddRange(items)
    End Sub
    Sub AddRange(items As IEnumerable(Of String))
        For Each item As String In items
            Add(item)
        Next
    End Sub
    Sub Add(key As String)
        ' GetOrAdd leaves an existing key untouched, so adding a duplicate changes nothing.
        Me.Dic.GetOrAdd(key, True)
    End Sub
    Function ContainsKey(key As String) As Boolean
        Return Me.Dic.ContainsKey(key)
    End Function
    Function Count() As Integer
        ' Keys returns a snapshot, so the count reflects the moment of the call.
        Return Me.Dic.Keys.Count
    End Function
    ReadOnly Property Keys As IEnumerable(Of String)
        Get
            Return Me.Dic.Keys
        End Get
    End Property
End Class
