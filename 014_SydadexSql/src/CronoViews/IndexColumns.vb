' Names the fields of an index column row, ObjectId at 0 through ColumnName at 8.
Namespace CronoViews

	Public Enum IndexColumns
		ObjectId
		IndexName
		IsClustered
		IsUnique
		IsPrimaryKey
		IsDisabled
		SchemaName
		TableName
		ColumnName
	End Enum
End Namespace
