' Holds one row of constraint metadata as typed properties. The base constructor fills them by
' copying each matching, non-null DataRow column into the property with the same name.
Imports Sydadex.Sql.CronoViews

Public Class ConstraintMetadata
    Inherits ItemMetadata(Of Constraints)

    Public Sub New(row As DataRow)
        MyBase.New(row)
    End Sub

    Public Property DatabaseName As String
    Public Property SchemaName As String
    Public Property ConstraintName As String
    Public Property TableSchemaName As String
    Public Property TableName As String
    Public Property ConstraintType As String
    Public Property IsDeferrable As String
    Public Property InitiallyDeferred As String
    Public Property ColumnCount As Integer
    Public Property ColumnName As String

End Class
