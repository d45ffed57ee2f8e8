' Same fields and values as AnsiForeignKeys, 0 to 14, plus IsDisabled at 15 appended after them.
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
