' Generates the argument's sum over its whole partition, repeated on every row. With no partition
' the OVER clause is empty and the sum covers all rows. PctFunction and RunningPct reuse Total.
Imports System.ComponentModel

<Description("TOTAL")>
Friend Class TotalFunction
    Inherits AggregationFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        Return Total(functionValue.Arguments.First.Code(config), functionValue.PartitionArgument, config)
    End Function

    Public Shared Function Total(num As String, partition As PartitionBy, config As Config) As String
        Return $"sum({num}) OVER ({partition?.Code(config)})"
    End Function

End Class
