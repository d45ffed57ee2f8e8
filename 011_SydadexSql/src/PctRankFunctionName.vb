' Generates each row's relative rank by dividing rank() by the number of rows in its partition.
Imports System.ComponentModel

<Description("PctRank")>
Friend Class PctRankFunctionName
    Inherits AggregationFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        Dim cociente As String = PctRankFunctionName.Quotient(functionValue, config)
        ' Multiplying by 1.0 makes SQL Server divide in decimals, so rank 3 of 4 rows gives 0.75
        ' instead of integer 0.
        Return $"1.0*{cociente}"
    End Function

    ''' <summary>
    ''' Quantile functions reuse this shared ratio. rank() takes the full over clause, partition and
    ''' order. count(*) takes only the partition, since counting needs no order.
    ''' </summary>
    Public Shared Function Quotient(functionValue As FunctionValue, config As Config) As String
        Dim rango = $"rank() OVER ({functionValue.ActualOverClause?.DefinitionCode(config)})"
        Dim count = $"count(*) OVER ({functionValue.PartitionArgument?.Code(config)})"
        Dim cociente = $"{rango}/{count}"
        Return cociente
    End Function

End Class
