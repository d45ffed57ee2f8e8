' Lists five column extended-property fields with implicit ordinals 0 to 4, in declaration order.
Namespace CronoViews
	Public Enum ColumnExtendedProperties

        SchemaName
        TableName
        ColumnName
        ExtendedPropertyName
        ExtendedPropertyValue

	End Enum

End Namespace
