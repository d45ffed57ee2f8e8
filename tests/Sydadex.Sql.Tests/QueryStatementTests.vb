Imports Sydadex.Sql

''' <summary>
''' A SELECT read as a statement is the query statement the engine runs (ValmeZo's ToQueryStatement,
''' its views' columns), and a parsed predicate is read back by ValmeZo's filters.
''' </summary>
Public Class QueryStatementTests

    <Fact>
    Public Sub Select_ReadAsStatement_IsAQueryStatementWithItsColumns()
        Dim stm = "select c.Name as Customer, c.Total from Customers c where c.Total > 10".ToStatements.Single
        Assert.IsAssignableFrom(Of IQueryStatement)(stm)
        Dim query = DirectCast(stm, IQueryStatement)
        Assert.Same(query, query.Query)
        Assert.Equal({"Customer", "Total"}, query.Columns.Select(Function(c) c.Alias))
        Assert.Equal("c", query.FirstTableAliasName)
        query.Description = "Customers over 10"
        Assert.Equal("Customers over 10", stm.Description)

        ' A query held by an expression gives its statement the same way.
        Dim fromExpression = "(select c.Total from Customers c)".ToExpression.Query
        Assert.Single(fromExpression.Columns)
        Assert.Null("1 + 2".ToExpression.Query)
    End Sub

    <Fact>
    Public Sub Predicates_AreReadBackAsOperatorAndOperands()
        Dim between = "Price between 1 and 5".ToExpression
        Assert.True(between.IsPredicate)
        Assert.True(between.IsPredicateBetween)
        Assert.Equal("Price", between.LeftOperand.RenreVo)
        Assert.Equal({"1", "5"}, {between.RightOperandBetween1.RenreVo, between.RightOperandBetween2.RenreVo})

        Dim inList = "Name in ('a', 'b')".ToExpression
        Assert.True(inList.IsPredicateIn)
        Assert.Equal(2, inList.ExpressionListItems.Count)

        Dim both = "Price > 1 or Name = 'a'".ToExpression
        Assert.True(both.IsMultiPredicate)
        Assert.True(both.IsMultiPredicateOr)
        Assert.False("Price + 1".ToExpression.IsPredicate)
    End Sub

End Class
