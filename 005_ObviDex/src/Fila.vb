' Holds one selected data row as SQL-formatted values keyed by column, so the row can be matched
' again in other data and turned into a WHERE condition. Values are read by each column's filter
' alias, and conditions name its filter expression.
Imports Sydadex.Sql
Imports ValmeZo
Imports System.Data.Common
Imports System.Data

Public Class Fila
    Inherits Dictionary(Of SydadexQueryColumn, String)

    Private ReadOnly Row As DataRow

    Public Sub New(columnas As IEnumerable(Of SydadexQueryColumn), row As DataRow)
        Me.Row = row
        For Each col In columnas
            MyBase.Add(col, row.ToSqlFormat(col.AliasForFilter))
        Next
    End Sub

    Public Function Es(row As DataRow) As Boolean
        Return Me.Keys.All(Function(Key) row.ToSqlFormat(Key.AliasForFilter) = Me(Key))
    End Function

    Public Function FiltroDe(columnas As IEnumerable(Of SydadexQueryColumn)) As String
        Return String.Join(" AND ", columnas.Select(Function(col) FiltroDe(col)))
    End Function

    Public Function FiltroDe(columna As SydadexQueryColumn) As String
        Dim alias_ = columna.RenreVoForFilter
        Dim valor = Me(columna)

        ' The text NULL becomes an IS NULL test, since SQL equality with NULL never holds.
        Return String.Format(If(valor = "NULL", "{0} IS NULL", "{0}={1}"), alias_, valor)
    End Function

End Class
