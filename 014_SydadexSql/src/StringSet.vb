''' <summary>
''' A set of strings whose equality is decided by StringEqualityComparer, optionally filled from a
''' given sequence.
''' </summary>
Public Class StringSet
    Inherits HashSet(Of String)

    Public Sub New()
        MyBase.New(New StringEqualityComparer)
    End Sub

    Public Sub New(ByVal items As IEnumerable(Of String))
        Me.New()
        Me.AddRange(items)
    End Sub
End Class
