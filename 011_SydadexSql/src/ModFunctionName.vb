''' <summary>
''' Renders MOD(a,b) as (a % b), wrapping each operand in parentheses when AddParhentesisIfNeeded
''' calls for it; exactly two arguments are required.
''' </summary>
<ComponentModel.Description("MOD")>
Friend Class ModFunctionName : Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(2)
        Dim num1 = params.ElementAt(0)
        Dim num2 = params.ElementAt(1)

        Return $"({num1.AddParhentesisIfNeeded} % {num2.AddParhentesisIfNeeded})"
    End Function

    Private Function IsUnaryExpression(num As String) As Boolean
        Dim expr = num.TryToExpression
        If expr Is Nothing Then Return True
        Return expr.IsUnary
    End Function

End Class
