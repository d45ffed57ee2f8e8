''' <summary>
''' Presents an ExpressionList as a single value node. Code passes the list's code through
''' AddParenthesis and falls back to an empty string when Items is Nothing. Enumeration,
''' ExpressionList and Subexpresiones all expose the same underlying items. Value collects each
''' item's ContentValue, and Evaluate collects each item's evaluated result, into a list through
''' ToTypedList. The members other than Code read Items.Items directly.
''' </summary>
Friend Class ExpressionListValue
    Inherits br
    Implements IEnumerable(Of IExpression)
    Friend ReadOnly Items As ExpressionList

    Public Sub New(list As ExpressionList)
        Items = list
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return CType(IfIsNull(Items?.Code(config), CType(String.Empty, SqlString)).ToString.AddParenthesis, SqlString)
    End Function

    Friend Overrides Function ExpressionList(config As Config) As IEnumerable(Of IExpression)
        Return Items.Items.Select(Function(i) CType(i, IExpression)).ToList
    End Function

    Public Function GetEnumerator() As IEnumerator(Of IExpression) Implements IEnumerable(Of IExpression).GetEnumerator
        Return Items.Items.Select(Function(v) CType(v, IExpression)).GetEnumerator()
    End Function

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return Items.Items
    End Function

    Public Overrides Function Value() As Object
        Return Items.Items.Select(Function(e) e.ContentValue).ToTypedList
    End Function

    Friend Overrides Function Evaluate(config As Config)
        Return Items.Items.Select(Function(e) e.Evaluate(config)).ToList.ToTypedList
    End Function

End Class
