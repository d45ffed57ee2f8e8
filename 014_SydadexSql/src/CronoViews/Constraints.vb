' Names the fields of a constraint row, ten members valued 0 to 9 in declaration order.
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
