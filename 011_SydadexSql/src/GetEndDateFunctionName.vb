''' <summary>
''' Same next-row end as GetEndDatetime, moved one day earlier with DATEADD, so each period ends the
''' day before the following row's start.
''' </summary>
<System.ComponentModel.Description("GetEndDate")>
Class GetEndDateFunctionName
    Inherits AggregationFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        Dim endDateTime = GetEndDateTimeFunctionName.EndDateTime(functionValue, config)
        Return $"DATEADD(d,-1,{endDateTime})"
    End Function

End Class
