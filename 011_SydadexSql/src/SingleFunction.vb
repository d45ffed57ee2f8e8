' Generates an aggregate that returns the group's value only when all its non-null values agree,
' by comparing max with min. Otherwise the CASE has no ELSE and gives NULL.
Imports System.ComponentModel

<Description("SINGLE")>
Friend Class SingleFunction
    Inherits AggregationFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString

        Dim num As SqlString = functionValue.Arguments.First.Code(config)
        Dim parcial = $"CASE WHEN max({num})=min({num}) THEN max({num}) END"
        Return parcial
    End Function

End Class
