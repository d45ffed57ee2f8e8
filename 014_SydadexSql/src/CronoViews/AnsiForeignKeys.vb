' Names the fields of a foreign key row, the referencing column and then the referenced key,
' valued 0 to 14; it matches ForeignKeys without IsDisabled.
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
