' Replaces null with an empty string. The SQL form is coalesce(x,''), and local evaluation does
' the same for both null markers.
Imports System.ComponentModel

<Description("EMPTYIFNULL")>
Friend Class EmptyIfNullFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return $"coalesce({params.Single},'')"
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Dim arg1 = args.FirstOrDefault?.Evaluate(config)
        ' Both Nothing, meaning no argument, and DBNull.Value become String.Empty. Any other value
        ' passes through unchanged.
        Dim ret = If(arg1 Is Nothing Or arg1 Is DBNull.Value, String.Empty, arg1)
        Return ret
    End Function

End Class
