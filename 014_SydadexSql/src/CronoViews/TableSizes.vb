' Table size fields, object_id at 0, then row count and space figures in KB up to 8.
Namespace CronoViews

	Public Enum TableSizes
		object_id
		DatabaseName
		SchemaName
		TableName
		RowCount
		DiskSpaceKB
		DataSpaceKB
		IndexSpaceKB
		UnusedSpaceKB
	End Enum
End Namespace
