' Generates each row's share of its partition total by dividing the argument's SQL by
' TotalFunction's windowed sum. For example, a row of 5 in a partition summing to 20 becomes 5
' over 20.
Imports System.ComponentModel

<Description("PCT")>
Friend Class PctFunction
    Inherits AggregationFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        Dim number As SqlString = functionValue.Arguments.First.Code(config)
        Dim total As String = TotalFunction.Total(number, functionValue.PartitionArgument, config)
        Return DivideFunctionName.Divide(number, total)
    End Function

End Class
