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
            ' Called as a function: on an Object the extension method is not found (late binding).
            result.Add(column.ColumnName, If(row.IsNull(column), Nothing, ExtensionesDeObject.CreateExpression(row(column))))
        Next
        Return result
    End Function

End Module
