Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeExpression

    ''' <summary>
    ''' The value with the variables of the dictionary; the queries it meets (a subquery, a query value) run through
    ''' executeQuery (Config.ExecuteQueryAction).
    ''' </summary>
    <Extension> Public Function Evaluate(expr As IExpression, dictionary As ExpressionDictionary, executeQuery As Func(Of IQueryStatement, DataTable)) As Object
        Return expr.Evaluate(New Config With {
            .Dictionary = dictionary,
            .ExecuteQueryAction = If(executeQuery Is Nothing, Nothing, Function(query As ISydadexConsulta) executeQuery(query.ToStatement))
        })
    End Function

    ''' <summary>
    ''' The expression with the names of the dictionary put in: its value as a literal when it evaluates to one with
    ''' them, else its text with their values written in (ExpressionDictionary.ApplyValues), read back against its catalog.
    ''' </summary>
    <Extension> Public Function Simplify(expr As IExpression, dictionary As ExpressionDictionary) As IExpression
        If expr Is Nothing OrElse dictionary Is Nothing Then Return expr
        Dim value = expr.Evaluate(New Config With {.Dictionary = dictionary})
        If value IsNot Undefined.Value Then Return SydadexConvert.SydadexSerialize(If(value, DBNull.Value)).ToExpression(expr.Catalog)
        Return dictionary.ApplyValues(expr.ToExpressionPropia).ToExpression(expr.Catalog)
    End Function

End Module
