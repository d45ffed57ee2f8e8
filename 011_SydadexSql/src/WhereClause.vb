''' <summary>
''' Wraps the predicate list of a WHERE clause. Code is the list's own text without the WHERE
''' keyword, and Predicates reads and writes straight through to that list.
''' </summary>
Friend Class WhereClause
    Inherits ScriptNode
    Friend ReadOnly PredicateList As PredicateList

    Sub New(sl As PredicateList)
        Me.PredicateList = sl
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return Me.PredicateList.Code(config)
    End Function

    Public Property Predicates As IEnumerable(Of IExpression)
        Get
            Return Me.PredicateList.Predicates
        End Get
        Set(value As IEnumerable(Of IExpression))
            Me.PredicateList.Predicates = value
        End Set
    End Property

End Class
