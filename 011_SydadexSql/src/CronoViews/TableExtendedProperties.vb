' Lists four table extended-property fields with implicit ordinals 0 to 3, in declaration order.
Namespace CronoViews
	Public Enum TableExtendedProperties

        SchemaName
        TableName
        ExtendedPropertyName
        ExtendedPropertyValue

	End Enum

End Namespace
