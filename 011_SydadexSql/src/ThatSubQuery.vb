''' <summary>
''' Groups the parts to the right of THAT: a predicate list, an optional top and an optional
''' ordering. Code joins whichever parts are present with single spaces, always in the order
''' predicate, top, order.
''' </summary>
Friend Class ThatSubQuery
    Inherits ScriptNode
    Friend ReadOnly Top As TopStm
    Friend ReadOnly OrderBy As OrderByList
    Friend ReadOnly Predicate As PredicateList

    Sub New(search As PredicateList, top As TopStm, order As OrderByList)
        Me.Predicate = search
        Me.Top = top
        Me.OrderBy = order
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim nodos As New List(Of ScriptNode) From {
            Me.Predicate,
            Me.Top,
            Me.OrderBy
        }
        Dim nodosreales As IEnumerable(Of ScriptNode) = nodos.Where(Function(sn) sn IsNot Nothing)
        Dim lista = nodosreales.Select(Function(n) n.Code(config))
        Return String.Join(" ", lista)
    End Function


End Class
