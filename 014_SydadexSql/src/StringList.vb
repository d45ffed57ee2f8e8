''' <summary>
''' List of strings whose Contains, DistinctValues, Intersect and Except use StringEqualityComparer
''' instead of default string equality.
''' </summary>
Public Class StringList
    Inherits List(Of String)
    ReadOnly Comparer As New StringEqualityComparer
    Public Overloads Function Contains(item As String) As Boolean
        ' The two-argument call resolves to the LINQ overload that takes a comparer, so this
        ' method does not call itself.
        Return Me.Contains(item, Comparer)
    End Function
    Public Sub New()
    End Sub
    Public Function DistinctValues() As IEnumerable(Of String)
        Return Me.Distinct(Comparer)
    End Function
    Public Sub New(lista As IEnumerable(Of String))
        AddRange(lista)
    End Sub
    Function Intersect(items As IEnumerable(Of String)) As IEnumerable(Of String)
        ' Results are deferred LINQ sequences that reflect later changes to the list.
        Return MyBase.Intersect(items, Me.Comparer)
    End Function
    Function Except(items As IEnumerable(Of String)) As IEnumerable(Of String)
        Return MyBase.Except(items, Me.Comparer)
    End Function
End Class
