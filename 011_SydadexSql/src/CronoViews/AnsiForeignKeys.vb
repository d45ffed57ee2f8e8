' Lists fifteen foreign-key fields with implicit ordinals 0 to 14 in declaration order; inserting
' a member renumbers all that follow.
Namespace CronoViews

	Public Enum AnsiForeignKeys
		SchemaName
		ForeignKeyName
		UpdateRule
		DeleteRule
		TableSchemaName
		TableName
		ColumnName
		IsNullable
		DataType
		OrdinalPosition
		ReferencedPrimaryKeyName
		ReferencedSchemaName
		ReferencedTableName
		ReferencedColumnName
		ReferencedOrdinalPosition
	End Enum

End Namespace
