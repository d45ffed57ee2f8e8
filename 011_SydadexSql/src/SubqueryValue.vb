''' <summary>
''' Wraps a SELECT statement used as a value. Code puts its SQL in parentheses, Evaluate runs it
''' through the statement, and tree walks see no subexpressions.
''' </summary>
Friend Class SubqueryValue
    Inherits br
    Private ReadOnly Subquery As SelectStm

    Public Sub New(query As SelectStm)
        Me.Subquery = query
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return String.Format("({0})", Subquery.Code(config))
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        Return Subquery.Evaluate(config)
    End Function
End Class
