''' <summary>
''' MARGIN divides the difference of its first two arguments by the first; Ratio is shared with
''' MARKUP, which passes the second instead.
''' </summary>
<ComponentModel.Description("MARGIN")>
Friend Class MarginFunctionName : Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return MarginFunctionName.Ratio(params, params.ElementAt(0))
    End Function

    Public Shared Function Ratio(params As IEnumerable(Of String), dividend As String) As String
        ' ElementAt throws when there are fewer than two params; extra params are ignored.
        Dim num1 = params.ElementAt(0)
        Dim num2 = params.ElementAt(1)
        Dim resta = SubstractionFunctionName.Substraction(num1, num2)
        Return DivideFunctionName.Divide(resta, dividend)
    End Function

End Class
