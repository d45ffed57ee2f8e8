' Holds one row of foreign key metadata. Each row carries a single column, its referenced column
' and both ordinal positions, filled from the same-named DataRow columns by the base constructor.
' The class can also build the SQL that drops the key.
Imports Sydadex.Sql
Imports Sydadex.Sql.CronoViews

Public Class ForeignKeyMetadata
    Inherits ItemMetadata(Of ForeignKeys)

    Public Sub New(row As DataRow)
        MyBase.New(row)
    End Sub

    Public Property SchemaName As String
    Public Property ForeignKeyName As String
    Public Property UpdateRule As String
    Public Property DeleteRule As String
    Public Property TableSchemaName As String
    Public Property TableName As String
    Public Property ColumnName As String
    Public Property IsNullable As Boolean
    Public Property DataType As String
    Public Property OrdinalPosition As Integer
    Public Property ReferencedPrimaryKeyName As String
    Public Property ReferencedSchemaName As String
    Public Property ReferencedTableName As String
    Public Property ReferencedColumnName As String
    Public Property ReferencedOrdinalPosition As Integer
    Public Property IsDisabled As Boolean

    Public Function DropSql() As String
        ' Builds the bracketed two-part name, e.g. [dbo].[Orders], which ToIdentifier turns into
        ' the table whose key DropForeignKeySql removes.
        Dim tbl = $"[{SchemaName}].[{TableName}]".ToIdentifier()
        Return tbl.DropForeignKeySql(ForeignKeyName)
    End Function

End Class
