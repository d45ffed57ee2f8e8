' Lists ten constraint fields with implicit ordinals 0 to 9, ending with ColumnCount (8) and
' ColumnName (9).
Namespace CronoViews
	Public Enum Constraints
		DatabaseName
		SchemaName
		ConstraintName
		TableSchemaName
		TableName
		ConstraintType
		IsDeferrable
		InitiallyDeferred
		ColumnCount
		ColumnName
	End Enum

End Namespace
