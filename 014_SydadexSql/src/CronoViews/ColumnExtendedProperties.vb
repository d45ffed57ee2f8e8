' Names the fields of a column extended-property row, SchemaName at 0 through
' ExtendedPropertyValue at 4.
Namespace CronoViews

Public Enum ColumnExtendedProperties
	SchemaName
	TableName
	ColumnName
	ExtendedPropertyName
	ExtendedPropertyValue
End Enum
End Namespace
