' Turns zero into null. The SQL CASE has no ELSE, so 0 and NULL both give NULL. Evaluate returns
' DBNull.Value when there is no argument or it equals the Integer 0.
Imports System.ComponentModel

<Description("NULLIFZERO")>
Friend Class NullIfZeroFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return $"CASE WHEN {params.Single}<>0 THEN {params.Single} END"
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Dim arg1 = args.FirstOrDefault?.Evaluate(config)
        Dim ret = If(arg1 Is Nothing OrElse arg1.Equals(0), DBNull.Value, arg1)
        Return ret
    End Function

End Class
