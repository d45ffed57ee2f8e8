Imports System.Runtime.CompilerServices

''' <summary>What ValmeZo reads of a column of a CREATE TABLE (its schema views and table builders).</summary>
Partial Public Interface IColumn
    ReadOnly Property NullNotNullConstraint As INullNotNullConstraint
    ReadOnly Property CollationName As String
    ReadOnly Property ForeignKey As IForeignConstraint
End Interface

Partial Public Interface IForeignConstraint
    ''' <summary>The columns of the table that hold the key.</summary>
    ReadOnly Property Columns As IEnumerable(Of String)
End Interface

Partial Public Class Column

    Private ReadOnly Property IColumn_NullNotNullConstraint As INullNotNullConstraint Implements IColumn.NullNotNullConstraint
        Get
            Return NullNotNullConstraint
        End Get
    End Property

    Private ReadOnly Property IColumn_CollationName As String Implements IColumn.CollationName
        Get
            Return ColumnDefinition?.Collation?.Name?.Name
        End Get
    End Property

    Private ReadOnly Property IColumn_ForeignKey As IForeignConstraint Implements IColumn.ForeignKey
        Get
            Return ForeignKey
        End Get
    End Property

End Class

Partial Friend Class ColumnDefinition

    Private ReadOnly Property IColumn_NullNotNullConstraint As INullNotNullConstraint Implements IColumn.NullNotNullConstraint
        Get
            Return NullNotNullConstraint
        End Get
    End Property

    Private ReadOnly Property IColumn_CollationName As String Implements IColumn.CollationName
        Get
            Return Collation?.Name?.Name
        End Get
    End Property

    Private ReadOnly Property IColumn_ForeignKey As IForeignConstraint Implements IColumn.ForeignKey
        Get
            Return ForeignKey
        End Get
    End Property

End Class

Partial Friend Class ForeignConstraint

    ''' <summary>The key columns: the ones the constraint names, else the column it is declared on.</summary>
    Private ReadOnly Property IForeignConstraint_Columns As IEnumerable(Of String) Implements IForeignConstraint.Columns
        Get
            If ForeignKeyColumns IsNot Nothing Then Return ForeignKeyColumns.Items.Select(Function(f) f.ColumnName.Name).ToList
            Dim aliasColumn = Me.AscendienteTipo(Of ColumnAlias)()
            If aliasColumn IsNot Nothing Then Return {aliasColumn.Name}
            Dim columnDef = Me.AscendienteTipo(Of ColumnDefinition)()
            If columnDef IsNot Nothing Then Return {columnDef.Name}
            Return {}
        End Get
    End Property

    Friend ReadOnly Property RenreVoText As String
        Get
            Return RenreVo
        End Get
    End Property

End Class

Public Module ExtensionesDeIForeignConstraint

    ''' <summary>The key as RenreVo: REFERENCES table(columns) [ON DELETE ...].</summary>
    <Extension> Public Function RenreVo(fk As IForeignConstraint) As String
        If fk Is Nothing Then Return Nothing
        If TypeOf fk Is ForeignConstraint Then Return DirectCast(fk, ForeignConstraint).RenreVoText
        Dim onDelete = If(fk.OnDeleteOption = OnDeleteOptions.None, "", $" ON DELETE {fk.OnDeleteOption.DescriptionAttribute}")
        Return $"REFERENCES {fk.ReferencedTable?.FullName}({String.Join(",", fk.ReferencedColumns.EmptyIfNull)}){onDelete}".Trim
    End Function

End Module

Public Module ExtensionesDeIColumnForValmeZo

    ''' <summary>The column states a data type (a computed column may not).</summary>
    <Extension> Public Function HasDataType(c As IColumn) As Boolean
        Return Not String.IsNullOrWhiteSpace(c?.ColumnDataType)
    End Function

    ''' <summary>"NULL" or "NOT NULL", as the column is.</summary>
    <Extension> Public Function NullNotNull(c As IColumn) As String
        Return If(c.IsNotNull, "NOT NULL", "NULL")
    End Function

    ''' <summary>The column as a CREATE TABLE defines it: name, data type and nullability: "[Name] varchar(50) NOT NULL".</summary>
    <Extension> Public Function TypeNullableDefinition(c As IColumn) As String
        Return $"[{c.Name}] {c.ColumnDataType} {c.NullNotNull}"
    End Function

    ''' <summary>The name of a foreign key of the table on the columns (comma-separated): "FOREIGN KEY dbo.Orders(CustomerId)".</summary>
    <Extension> Public Function GetForeignKeyName(fk As IForeignConstraint, table As IIdentifier, columns As String) As String
        Return $"FOREIGN KEY {table?.FullName?.Replace("[", "").Replace("]", "")}({columns})"
    End Function

End Module
