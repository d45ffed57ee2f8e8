' Lists sixteen foreign-key fields with ordinals 0 to 15: the fifteen of AnsiForeignKeys in the
' same order, then IsDisabled at 15.
Namespace CronoViews

	Public Enum ForeignKeys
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
		IsDisabled
	End Enum

End Namespace
