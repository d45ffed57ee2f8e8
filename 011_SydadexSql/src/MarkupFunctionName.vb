''' <summary>
''' Like MARGIN, but divides the difference of the first two arguments by the second: for 100 and
''' 80, the divisor is 80.
''' </summary>
<ComponentModel.Description("MARKUP")>
Friend Class MarkupFunctionName : Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Dim dividendo = params.ElementAt(1)
        Return MarginFunctionName.Ratio(params, dividendo)
    End Function

End Class
