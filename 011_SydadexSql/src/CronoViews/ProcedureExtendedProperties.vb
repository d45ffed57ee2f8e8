' Lists four procedure extended-property fields with implicit ordinals 0 to 3, in declaration
' order.
Namespace CronoViews
	Public Enum ProcedureExtendedProperties

        SchemaName
        ProcedureName
        ExtendedPropertyName
        ExtendedPropertyValue

	End Enum

End Namespace
