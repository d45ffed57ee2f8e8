''' <summary>
''' Generates a cumulative sum whose frame runs from the partition's first row to the current row in
''' order-by order, so values 2, 3 and 5 give 2, 5 and 10. The shared RunningSum builder is reused
''' by RunningPct, and null partition or order codes are left out of OVER.
''' </summary>
<System.ComponentModel.Description("RunningSum")>
Friend Class RunningSumFunction
    Inherits AggregationFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        Return RunningSum(functionValue.Arguments.First.Code(config), functionValue.PartitionArgument, functionValue.OrderByArgument, config)
    End Function

    Public Shared Function RunningSum(num As String, partition As PartitionBy, orderBy As OrderByList, config As Config) As String
        Dim lpbo = {partition?.Code(config), orderBy?.Code(config)}
        Dim list = lpbo.SkipNulls()
        Dim strOver = list.JoinSpace
        Return $"sum({num}) OVER ({strOver} ROWS BETWEEN UNBOUNDED PRECEDING AND CURRENT ROW)"
    End Function

End Class
