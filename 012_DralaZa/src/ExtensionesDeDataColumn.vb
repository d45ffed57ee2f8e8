' Adds DataColumn.NameAndSqlType, built from the column's schema row by CreateTableBuilder, or an
' empty string when there is no schema row.
Imports System.Data
Imports System.Runtime.CompilerServices
Imports ValmeZo

Public Module ExtensionesDeDataColumn

    <Extension>
    Public Function NameAndSqlType(column As DataColumn) As String

        Dim schemaRow As DataRow = column.GetSchemaRow

        If schemaRow IsNot Nothing Then

            Return CreateTableBuilder.NameAndSqlType(schemaRow, Nothing)

        Else

            Return String.Empty

        End If

    End Function

End Module
