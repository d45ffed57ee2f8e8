Imports System.ComponentModel

''' <summary>
''' Replaces null with 0. SQL uses coalesce(x,0). Evaluate returns 0 for Nothing or DBNull.Value and
''' passes other values through unchanged.
''' </summary>
<Description("ZEROIFNULL")>
Friend Class ZeroIfNullFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return $"coalesce({params.Single},0)"
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Dim arg1 = args.FirstOrDefault?.Evaluate(config)
        Dim ret = If(arg1 Is Nothing Or arg1 Is DBNull.Value, 0, arg1)
        Return ret
    End Function

End Class
