Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Partial Public Module ExtensionesDeDataRow

    ''' <summary>
    ''' The row's columns as variables: each column name with its value (DBNull as Nothing).
    ''' </summary>
    <Extension()>
    Public Function ToExpressionDictionary(row As DataRow) As ExpressionDictionary
        Dim result As New ExpressionDictionary
        For Each column As DataColumn In row.Table.Columns
            Dim value = If(row.IsNull(column), Nothing, row(column))
            result.Add(column.ColumnName, value.CreateExpression)
        Next
        Return result
    End Function

End Module
