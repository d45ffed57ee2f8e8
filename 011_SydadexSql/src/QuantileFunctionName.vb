' Generates each row's quantile bucket for a segment count given as the function's argument.
Imports System.ComponentModel

<Description("Quantile")>
Friend Class QuantileFunctionName
    Inherits AggregationFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        VerifyArgumentCount(1)
        ' The single argument is evaluated at generation time to an Integer, so it must reduce to
        ' a constant.
        Dim value As Integer = functionValue?.Arguments.Single.Expression.Evaluate(Of Integer)()
        Return QuantileCode(value, functionValue, config)
    End Function

    ''' <summary>
    ''' Scales the rank ratio by the segment count and rounds up. For 4 segments, rank 3 of 8 rows
    ''' gives ceiling(4.0*3/8) = ceiling(1.5) = 2.
    ''' </summary>
    Public Shared Function QuantileCode(quantile As Integer, functionValue As FunctionValue, config As Config) As String

        Dim cociente As String = PctRankFunctionName.Quotient(functionValue, config)
        Return $"ceiling({quantile}.0*{cociente})"
    End Function

End Class
