''' <summary>
''' Wraps a predicate expression as a literal value. It prints as a WHERE clause, and its value is
''' the predicate itself, unevaluated.
''' </summary>
Class PredicateLiteralValue
    Inherits ExpressionValue

    Friend ReadOnly Predicate As Expression

    Sub New(pred As Expression)
        Predicate = pred
    End Sub

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        ' No subexpressions are exposed, so walks over the tree do not enter the wrapped
        ' predicate.
        Return New Expression() {}
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' The predicate is parenthesized after WHERE, so its own operators keep their grouping.
        Return $"WHERE ({Predicate.Code(config)})"
    End Function

    Public Overrides Function Value() As Object
        Return Predicate
    End Function


    Public Overrides Function ToString() As String
        ' The text comes from SQL() rather than Code.
        Return SQL()
    End Function
End Class
