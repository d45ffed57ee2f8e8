' Adapts an ADO.NET ForeignKeyConstraint to IForeignConstraint by taking the child column names
' and the referenced table's identifier when constructed.
Imports System.Data
Imports Sydadex.Sql
Public Class DataTableForeignConstraint
    Implements IForeignConstraint

    Public ReadOnly Property Name As String Implements IForeignConstraint.Name
    Public ReadOnly Property Columns As IEnumerable(Of String) Implements IForeignConstraint.Columns
    Public ReadOnly Property ReferencedTable As IIdentifier Implements IForeignConstraint.ReferencedTable
    Public ReadOnly Property ReferencedColumns As IEnumerable(Of String) Implements IForeignConstraint.ReferencedColumns
    Public ReadOnly Property OnDeleteOption As OnDeleteOptions Implements IForeignConstraint.OnDeleteOption
    Public Sub New(fk As ForeignKeyConstraint)

        ' Select is lazy, so the column names are read from the constraint's column array each
        ' time Columns is enumerated.
        Columns = fk.Columns.Select(Function(c) c.ColumnName)
        ReferencedTable = fk.RelatedTable.TableIdentifier
        ' Referenced columns are taken from the related table's primary key columns.
        ReferencedColumns = fk.RelatedTable.PrimaryKeyColumns.Select(Function(c) c.ColumnName)

    End Sub
End Class
