' Parses each text into an expression and evaluates it with no table, checking arithmetic, null
' and comparison results.
Imports Sydadex.Sql

''' <summary>
''' Values of parsed expressions (ExpressionOperation / comparisons over Maths): SQL Server's rules.
''' </summary>
Public Class ExpressionEvaluationTests

    Private Shared Function Eval(renreVo As String) As Object
        Return renreVo.ToExpression.Evaluate
    End Function

    <Fact>
    Public Sub Arithmetic_KeepsIntegersPropagatesNullAndConcatenatesText()
        Assert.Equal(Of Object)(7, Eval("1 + 2 * 3"))
        ' Integer over integer truncates: 7 / 2 gives 3, while 7.0 / 2 gives 3.5.
        Assert.Equal(Of Object)(3, Eval("7 / 2"))
        Assert.Equal(Of Object)(3.5, Eval("7.0 / 2"))
        ' Numeric text is converted when added to a number, giving 15; two texts concatenate.
        Assert.Equal(Of Object)(15, Eval("'10' + 5"))
        Assert.Equal(Of Object)("ab", Eval("'a' + 'b'"))
        Assert.Same(DBNull.Value, Eval("1 + NULL"))
        Assert.Equal(Of Object)(New Date(2024, 2, 1), Eval("d'2024-01-31' + 1"))
        Assert.Equal(Of Object)(True, Eval("'abc' = 'ABC'"))
        Assert.Equal(Of Object)(True, Eval("2.5 < 3"))
    End Sub

End Class
