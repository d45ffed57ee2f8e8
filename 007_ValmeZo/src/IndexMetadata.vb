' Holds one row of index metadata, one column per row, filled by the base constructor from DataRow
' columns named like its properties. IsClustered and IsUnique hold strings, not Booleans.
Imports Sydadex.Sql.CronoViews

Public Class IndexMetadata
    Inherits ItemMetadata(Of Indexes)

    Public Sub New(row As DataRow)
        MyBase.New(row)
    End Sub

    Public Property IndexName As String
    Public Property IsClustered As String
    Public Property IsUnique As String
    Public Property IsPrimaryKey As Boolean
    Public Property IsDisabled As Boolean
    Public Property SchemaName As String
    Public Property TableName As String
    Public Property ColumnsCount As Integer
    Public Property ColumnName As String
    Public Property ConstraintName As String

End Class
