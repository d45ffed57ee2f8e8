' Lists nine index-column fields with implicit ordinals 0 to 8, with ColumnName last at 8.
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
