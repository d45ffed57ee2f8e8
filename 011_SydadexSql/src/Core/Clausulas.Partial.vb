' The single-list constructor that the other constructors of these clauses call (Me.New(items)).

Partial Friend Class ClausulaHaving
    Sub New(items As IEnumerable(Of String))
        MyBase.New(items)
    End Sub
End Class

Partial Friend Class ClausulaQualify
    Sub New(items As IEnumerable(Of String))
        MyBase.New(items)
    End Sub
End Class
