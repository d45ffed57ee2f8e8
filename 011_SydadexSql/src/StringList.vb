''' <summary>
''' A list of strings whose Contains, DistinctValues, Intersect and Except compare through
''' StringEqualityComparer instead of ordinary string equality.
''' </summary>
Public Class StringList
  Inherits List(Of String)

  Private ReadOnly Comparer As New StringEqualityComparer

  ''' <summary>
  ''' Shadows rather than overrides, so a call through a List(Of String) reference still uses the
  ''' ordinary List.Contains.
  ''' </summary>
  Public Shadows Function Contains(item As String) As Boolean
    Return Enumerable.Contains(Me, item, Comparer)
  End Function

  Public Sub New()
  End Sub

  Public Function DistinctValues() As IEnumerable(Of String)
    Return Me.Distinct(Comparer)
  End Function

  Public Sub New(lista As IEnumerable(Of String))
    AddRange(lista)
  End Sub

  Public Function Intersect(items As IEnumerable(Of String)) As IEnumerable(Of String)
    Return Enumerable.Intersect(Me, items, Comparer)
  End Function

  Public Function Except(items As IEnumerable(Of String)) As IEnumerable(Of String)
    Return Enumerable.Except(Me, items, Comparer)
  End Function

End Class
