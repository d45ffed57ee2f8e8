' Generates the relative change from the first argument to the second, (y - x) / x. It reuses the
' null-aware subtraction and the shared division. For example, 80 then 100 becomes 20 over 80.
Imports System.ComponentModel

<Description("PctVariance")>
Friend Class PctVarianceFunctionName
    Inherits CronoFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(2)
        Dim x = params.ElementAt(0)
        Dim y = params.ElementAt(1)
        Dim substraccion = SubstractionFunctionName.Substraction({y, x})
        Return DivideFunctionName.Divide($"{substraccion}", x)
    End Function

End Class
