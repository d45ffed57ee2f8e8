''' <summary>
''' Holds the schema, table and column names of a log table, and ColumnsDefinitions pairs each
''' column name with the SQL type text for that column. The constructor that takes a LogTableInfo
''' copies its schema and table names and its Audit-prefixed column names one to one. The
''' parameterless constructor leaves every name Nothing, so the names must be set before
''' ColumnsDefinitions is read, or its pairs carry Nothing names. The ten pairs come back in a fixed
''' order, from the auto-incrementing key column to the spid column.
''' </summary>
Public Class LogsTableMappings
	Implements ISpecialTableMappings

	Public Property SchemaName As String Implements ISpecialTableMappings.SchemaName
	Public Property TableName As String Implements ISpecialTableMappings.TableName
	Public Property IdColumn As String
	Public Property ParentIdColumn As String
	Public Property RootIdColumn As String
	Public Property StartDateColumn As String
	Public Property EndDateColumn As String
	Public Property DescriptionColumn As String
	Public Property RowsCountColumn As String
	Public Property MessageErrorColumn As String
	Public Property UserColumn As String
	Public Property SpidColumn As String

	Public Function ColumnsDefinitions() As IEnumerable(Of (String, String)) Implements ISpecialTableMappings.ColumnsDefinitions
		Return New (String, String)() {
			(IdColumn, "autoincrement PRIMARY KEY"),
			(ParentIdColumn, "integer"),
			(RootIdColumn, "integer"),
			(StartDateColumn, "datetime"),
			(EndDateColumn, "datetime"),
			(DescriptionColumn, "nvarchar(500)"),
			(RowsCountColumn, "integer"),
			(MessageErrorColumn, "nvarchar(max)"),
			(UserColumn, "nvarchar(50)"),
			(SpidColumn, "nvarchar(5)")
		}
	End Function

	Public Sub New()
	End Sub

	Public Sub New(info As LogTableInfo)
		SchemaName = info.SchemaName
		TableName = info.TableName
		IdColumn = info.AuditIdColumn
		ParentIdColumn = info.AuditParentIdColumn
		RootIdColumn = info.AuditRootIdColumn
		StartDateColumn = info.AuditStartDateColumn
		EndDateColumn = info.AuditEndDateColumn
		DescriptionColumn = info.AuditDescriptionColumn
		RowsCountColumn = info.AuditRowsCountColumn
		MessageErrorColumn = info.AuditMessageErrorColumn
		UserColumn = info.AuditUserColumn
		SpidColumn = info.AuditSpidColumn
	End Sub
End Class
