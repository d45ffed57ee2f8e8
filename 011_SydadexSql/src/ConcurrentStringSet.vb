' Provides a set of strings that can be shared across threads, built on a ConcurrentDictionary
' whose Boolean values are ignored; keys are compared through StringEqualityComparer, so
' membership follows that comparer.
Imports System.Collections.Concurrent

Public Class ConcurrentStringSet

  Private Dic As New ConcurrentDictionary(Of String, Boolean)(New StringEqualityComparer)

  Public Sub New()
  End Sub

  Public Sub New(items As IEnumerable(Of String))
    AddRange(items)
  End Sub

  Public Sub AddRange(items As IEnumerable(Of String))
    For Each item In items
      Add(item)
    Next
  End Sub

  Public Sub Add(key As String)
    ' GetOrAdd keeps the key already stored when an equal one is added again, so duplicates
    ' neither throw nor replace it.
    Dic.GetOrAdd(key, True)
  End Sub

  Public Function ContainsKey(key As String) As Boolean
    Return Dic.ContainsKey(key)
  End Function

  Public Function Count() As Integer
    Return Dic.Keys.Count
  End Function

  Public ReadOnly Property Keys As IEnumerable(Of String)
    Get
      Return Dic.Keys
    End Get
  End Property

End Class
