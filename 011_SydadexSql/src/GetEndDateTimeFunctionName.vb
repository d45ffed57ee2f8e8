''' <summary>
''' Window expression that gives each row's end as the next row's start within its partition,
''' ordered by start.
''' </summary>
<System.ComponentModel.Description("GetEndDatetime")>
Friend Class GetEndDateTimeFunctionName
    Inherits AggregationFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        Return EndDateTime(functionValue, config)
    End Function

    Public Shared Function EndDateTime(functionValue As FunctionValue, config As Config) As SqlString
        Dim startDateTime = functionValue.Arguments.First.Code(config)
        ' The optional second argument is the end used for the last row of a partition, where no
        ' following row exists; without it a fixed literal is used.
        Dim endna = functionValue.Arguments.Skip(1)?.FirstOrDefault?.Code(config)
        endna = endna.IfIsNull($"'21000101'")

        Dim partList = {functionValue.PartitionArgument?.Code(config).SQL, $"ORDER BY {startDateTime}"}.SkipNulls
        Return $"coalesce(max({startDateTime}) OVER ({partList.JoinSpace} ROWS BETWEEN 1 FOLLOWING AND 1 FOLLOWING),{endna})"
    End Function

End Class
