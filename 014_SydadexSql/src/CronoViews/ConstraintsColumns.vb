' Names the fields that link a constraint to its columns, valued 0 to 6, with Position last.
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
