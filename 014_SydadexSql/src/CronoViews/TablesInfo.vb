' Table summary fields valued 0 to 13, combining size, creation and change dates, and procedure
' details.
Namespace CronoViews
	Public Enum TablesInfo
		DatabaseName
		SchemaName
		TableName
		PrimaryKeyConstraintName
		RowCount
		DiskSpaceKB
		CreationDate
		ModifiedDate
		SchemaProcedureName
		ProcedureName
		LoadType
		LastExecutedDate
		ProcedureLastAltered
		BulkDate
	End Enum
End Namespace
