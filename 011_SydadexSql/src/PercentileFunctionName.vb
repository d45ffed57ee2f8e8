' Generates each row's bucket number when its window is split into a fixed number of equal
' segments: 100 for Percentile, 10 for Decile and 4 for Quartile. Each subclass passes its count
' to the two-argument constructor. The SQL itself comes from QuantileFunctionName.QuantileCode.
Imports System.ComponentModel

<Description("Percentile")>
Friend Class PercentileFunctionName
    Inherits AggregationFunctionName
    Private ReadOnly SegmentsCount As Integer
    Public Sub New(name As String)
        Me.New(name, 100)
    End Sub
    Public Sub New(name As String, segmentCount As Integer)
        MyBase.New(name)
        Me.SegmentsCount = segmentCount
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        ' The segment count is fixed, so any argument is rejected. With a null function value the
        ' count is Nothing, the comparison is not True, and the check passes.
        Dim c = functionValue?.Arguments.EmptyIfNull.Count
        If c <> 0 Then Throw New CronoException($"La función {FullName} no requiere ningún argumento.")
        Return QuantileFunctionName.QuantileCode(SegmentsCount, functionValue, config)
    End Function

End Class

<Description("Decile")>
Friend Class DecileFunctionName
    Inherits PercentileFunctionName
    Public Sub New(name As String)
        MyBase.New(name, 10)
    End Sub
End Class

<Description("Quartile")>
Friend Class QuartileFunctionName
    Inherits PercentileFunctionName
    Public Sub New(name As String)
        MyBase.New(name, 4)
    End Sub
End Class
