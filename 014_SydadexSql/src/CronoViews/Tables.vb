' Names the fields of a table row, DatabaseName at 0 through PrimaryKeyConstraintName at 4.
Namespace CronoViews
	Public Enum Tables
		DatabaseName
		SchemaName
		TableName
		TableType
		PrimaryKeyConstraintName
	End Enum

End Namespace
