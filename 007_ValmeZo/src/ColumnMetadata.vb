' Holds descriptive fields of a single column: location, key flag, position, default, nullability,
' type sizes and collation. The DataRow is handed to the ItemMetadata base constructor; this
' constructor sets none of the properties itself.
Imports Sydadex.Sql
Imports Sydadex.Sql.CronoViews

Public Class ColumnMetadata
	Inherits ItemMetadata(Of Columns)

	Public Property DatabaseName As String
	Public Property SchemaName As String
	Public Property TableName As String
	Public Property ColumnName As String
	Public Property IsPk As Boolean
	Public Property Position As Integer
	Public Property ColumnDefault As Object
	Public Property IsNullable As Boolean
	Public Property DataType As String
	Public Property MaxLength As Integer
	Public Property NumericPrecision As Integer
	Public Property NumericScale As Integer
	Public Property DatetimePrecision As Integer
	Public Property CollationName As String

	Public Sub New(row As DataRow)
		MyBase.New(row)
	End Sub

End Class
