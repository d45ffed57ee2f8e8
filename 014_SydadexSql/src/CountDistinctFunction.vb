' Renders a function call as SQL that counts the distinct values of its first argument, using the
' config to produce that argument's code.
Imports System.ComponentModel

<Description("COUNTDISTINCT")>
Friend Class CountDistinctFunction : Inherits AggregationFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        ' Only the first argument is rendered; any later arguments are ignored.
        Dim arg = functionValue.Arguments.First
        Dim code = arg.Code(config)
        Return $"count(DISTINCT {code})"
    End Function
End Class
