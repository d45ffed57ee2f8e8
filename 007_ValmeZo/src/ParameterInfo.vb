' Describes one routine parameter from a metadata row whose columns are named Database, Schema,
' RoutineName, ParameterName, ParameterMode and Position. Every accessor reads its value through
' DatabaseInfo helpers rather than indexing the row directly, and the data type comes in two
' forms: bare, or with length.
Imports System.Runtime.CompilerServices

Public Class ParameterInfo

	Private ReadOnly Row As DataRow

	Sub New(row As DataRow)
		Me.Row = row
	End Sub

	Friend Function CatalogName() As String
		Return DatabaseInfo.GetFieldValue(Row, "Database")
	End Function

	Function SchemaName() As String
		Return DatabaseInfo.GetFieldValue(Row, "Schema")
	End Function

	Function RoutineName() As String
		Return DatabaseInfo.GetFieldValue(Row, "RoutineName")
	End Function

	Function ParameterName() As String
		Return DatabaseInfo.GetFieldValue(Row, "ParameterName")
	End Function

	Private Function ParameterMode() As String
		Return DatabaseInfo.GetFieldValue(Row, "ParameterMode")
	End Function

	''' <summary>
	''' A parameter whose mode is exactly "OUT" is reported as the function's return value.
	''' </summary>
	Function IsFunctionReturnValue() As Boolean
		Return ParameterMode() = "OUT"
	End Function

	Function OrdinalPosition() As Integer
		Return DatabaseInfo.GetIntegerFieldValue(Row, "Position")
	End Function

	Friend Function DataType() As String
		Return DatabaseInfo.GetDataTypeField(Row)
	End Function

	ReadOnly Property DataTypeWithLenght As String
		Get
			Return DatabaseInfo.GetDataTypeWithLength(Row)
		End Get
	End Property

End Class
