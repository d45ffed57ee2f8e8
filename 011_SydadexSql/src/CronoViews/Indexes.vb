' Shares the first eight members of IndexColumns, but ordinal 8 is ColumnsCount here, so
' ColumnName is 9 and ConstraintName 10.
Namespace CronoViews
	Public Enum Indexes
		ObjectId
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
	End Enum

End Namespace
