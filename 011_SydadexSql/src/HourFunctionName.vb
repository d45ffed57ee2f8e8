''' <summary>
''' Renders HOUR(x) as DATEPART(hh,x), the hour of day from 0 to 23; exactly one argument is
''' required.
''' </summary>
<System.ComponentModel.Description("HOUR")>
Friend Class HourFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Dim source = params.ElementAt(0)
        Return $"DATEPART(hh,{source})"
    End Function

End Class
