' Generates each row's cumulative share of its partition total: the running sum in order-by order
' divided by the whole-partition sum. Values 2, 3 and 5 give running sums 2, 5 and 10 over a total
' of 10.
Imports System.ComponentModel

<Description("RunningPct")>
Friend Class RunningPctFunctionName
    Inherits AggregationFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        ' With no arguments, FirstOrDefault yields Nothing, which is then placed into both sums.
        Dim num As SqlString = functionValue.Arguments.FirstOrDefault?.Code(config)
        Dim variableAcumulada As String = RunningSumFunction.RunningSum(num, functionValue.PartitionArgument, functionValue.OrderByArgument, config)
        Dim total As String = TotalFunction.Total(num, functionValue.PartitionArgument, config)
        Dim parcial = DivideFunctionName.Divide(variableAcumulada, total)
        Return parcial
    End Function

End Class
