' Turns empty strings into null. The SQL CASE has no ELSE, so both '' and NULL give NULL. Evaluate
' returns DBNull.Value for Nothing or String.Empty and passes other values through.
Imports System.ComponentModel

<Description("NULLIFEMPTY")>
Friend Class NullIfEmptyFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return $"CASE WHEN {params.Single}<>'' THEN {params.Single} END"
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Dim arg1 = args.FirstOrDefault?.Evaluate(config)
        Dim ret = If(arg1 Is Nothing OrElse arg1.Equals(String.Empty), DBNull.Value, arg1)
        Return ret
    End Function

End Class
