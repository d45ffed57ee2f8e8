' Generates SQL for an expression's value on the next row of its window. An optional second
' argument supplies a fallback.
Imports System.ComponentModel

<Description("NEXT_VALUE")>
Friend Class NextValueFunctionName
    Inherits AggregationFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString

        Dim valueField As SqlString = functionValue.Arguments.First.Code(config)
        Dim fallbackValue As SqlString = functionValue.Arguments.Skip(1)?.FirstOrDefault?.Code(config)

        Dim valueOfPreviousRecord = [Next](valueField, functionValue.PartitionArgument, functionValue.OrderByArgument, config)
        ' coalesce replaces any null, so the fallback also applies when the next row exists but
        ' holds null, not only on the last row.
        If fallbackValue IsNot Nothing Then
            Return $"coalesce({valueOfPreviousRecord},{fallbackValue})"
        Else
            Return valueOfPreviousRecord
        End If

    End Function

    ''' <summary>
    ''' max over a frame of exactly the one following row is just that row's value. Null partition
    ''' or order codes are dropped, so with neither the OVER clause holds only the frame.
    ''' </summary>
    Public Shared Function [Next](num As String, partition As PartitionBy, orderBy As OrderByList, config As Config) As String
        Dim lpbo = {partition?.Code(config), orderBy?.Code(config)}
        Dim list = lpbo.SkipNulls()
        Dim strOver = list.JoinSpace
        Return $"max({num}) OVER ({strOver} ROWS BETWEEN 1 FOLLOWING AND 1 FOLLOWING)"

    End Function


End Class
