' Holds one row of table metadata. Given an IDataSource, it fetches the table's columns, foreign
' keys, indexes and constraints by passing its bracketed schema-qualified name, after
' ToIdentifier, to the matching data source method.
Imports Sydadex.Sql
Imports Sydadex.Sql.CronoViews

Public Class TableMetadata
    Inherits ItemMetadata(Of Tables)

    Public Sub New(row As DataRow)
        MyBase.New(row)
    End Sub

    Public Property DatabaseName As String
    Public Property PrimaryKeyConstraintName As String
    Public Property SchemaName As String
    Public Property TableName As String
    Public Property TableType As String

    Public Function FullTableName() As String
        ' For example, schema Sales and table Order Lines give [Sales].[Order Lines], the form
        ' that each Get method below hands to ToIdentifier.
        Return $"[{SchemaName}].[{TableName}]"
    End Function

    Public Function GetColumns(ds As IDataSource) As IEnumerable(Of ColumnMetadata)
        Return ds.GetColumnsMetadata(FullTableName().ToIdentifier())
    End Function

    Public Function GetForeignKeys(ds As IDataSource) As IEnumerable(Of ForeignKeyMetadata)
        Return ds.GetForeignKeysMetadata(FullTableName().ToIdentifier())
    End Function

    Public Function GetIndexes(ds As IDataSource) As IEnumerable(Of IndexMetadata)
        Return ds.GetIndexesMetadata(FullTableName().ToIdentifier())
    End Function

    Public Function GetConstraints(ds As IDataSource) As IEnumerable(Of ConstraintMetadata)
        Return ds.GetConstraintsMetadata(FullTableName().ToIdentifier())
    End Function

End Class
