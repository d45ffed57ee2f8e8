' Index row fields valued 0 to 13; unlike IndexColumns, IndexId sits at 1 and shifts the rest.
Namespace CronoViews

	Public Enum Indexes
		ObjectId
		IndexId
		IndexName
		IsClustered
		IsUnique
		IsPrimaryKey
		IsDisabled
		SchemaName
		TableName
		ColumnsCount
		ColumnName
		ConstraintName
		RowCount
		IndexSpaceKB
	End Enum
End Namespace
