' Turns an expression into a readable label instead of its data. Evaluate passes the first
' argument to Humanize, which tries these in order: the evaluated value, a predicate list, a
' filtered expression, a column name, a dictionary variable, and finally the expression text with
' brackets and a leading @ removed. Humanize calls itself on sub-expressions, so nested filters
' and variables resolve to their innermost label.
Imports System.ComponentModel

<Description("NAMEOF")>
Friend Class NameOfFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return "'xxx'"
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Dim arg1 = args.FirstOrDefault
        Return Humanize(arg1, config)
    End Function
    Private Function Humanize(expr As IExpression, config As Config) As String
        ' The query action is cleared while the label is evaluated, so building a label runs no
        ' query. It is restored before any recursive call below reads config.
        Dim fx = config.ExecuteQueryAction
        config.ExecuteQueryAction = Nothing
        Dim valor = expr?.Evaluate(config)
        config.ExecuteQueryAction = fx

        Dim pred = expr?.TryCast(Of PredicateList)
        Dim varName = expr.VariableName

        If expr Is Nothing Or valor Is Nothing Then
            Return String.Empty
        ElseIf valor Is SelectAll.Value Then
            Return SelectAll.Description.Entreparentesis
        ElseIf valor IsNot Undefined.Value Then
            Return valor.ToString
        ElseIf pred IsNot Nothing Then
            ' A single "=" comparison shows only its right side, so x = 'A' is labelled A. A
            ' single unary item is humanized directly. Anything else reads (filtrado).
            If pred.Items.Count = 1 Then
                Dim uno = pred.Items.FirstOrDefault.TryCast(Of ExpressionUnary)
                Dim comp = pred.Items.FirstOrDefault.TryCast(Of ComparisonPredicate)
                If comp?.Operation = "=" Then
                    Return Humanize(comp.RightExpression, config)
                ElseIf uno IsNot Nothing Then
                    Return Humanize(uno, config)
                End If
            End If
            Return "(filtrado)"

        ElseIf expr.IsExpressionFiltered Then
            Dim column = Humanize(expr.ExpressionFiltered, config)
            Dim pl = expr.ExpressionFilter.TryCast(Of PredicateList)
            Dim pred2 = Humanize(pl, config)
            Return $"{column} {pred2}"

        ElseIf expr.IsColumnName Then
            Return expr.ColumnName.SinCorchetes
        ElseIf config.Dictionary?.ContainsVariable(varName) Then
            Return Humanize(config.Dictionary.ItemVariable(varName), config)
        Else
            Return expr.RenreVoWithoutGuids.Replace("[", "").Replace("]", "").TrimStart("@"c)
        End If
    End Function
End Class
