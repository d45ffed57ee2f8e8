' Lists seven constraint-column fields with implicit ordinals 0 to 6, ending with Position at 6.
Namespace CronoViews

	Public Enum ConstraintsColumns
		DatabaseName
		SchemaName
		ConstraintName
		TableSchemaName
		TableName
		ColumnName
		Position
	End Enum

End Namespace
