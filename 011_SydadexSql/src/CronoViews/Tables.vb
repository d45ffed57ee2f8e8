' Lists five table fields with implicit ordinals 0 to 4, ending with PrimaryKeyConstraintName at
' 4.
Namespace CronoViews

	Public Enum Tables
		DatabaseName
		SchemaName
		TableName
        TableType
        PrimaryKeyConstraintName
	End Enum

End Namespace
