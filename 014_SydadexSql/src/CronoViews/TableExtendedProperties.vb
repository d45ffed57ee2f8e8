' Names the fields of a table extended-property row, valued 0 to 3.
Namespace CronoViews

	Public Enum TableExtendedProperties
		SchemaName
		TableName
		ExtendedPropertyName
		ExtendedPropertyValue
	End Enum


End Namespace
