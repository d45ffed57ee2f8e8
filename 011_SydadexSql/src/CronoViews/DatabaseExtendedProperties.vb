' Lists three database extended-property fields with implicit ordinals 0 to 2, in declaration
' order.
Namespace CronoViews

	Public Enum DatabaseExtendedProperties
		DatabaseName
		ExtendedPropertyName
		ExtendedPropertyValue
	End Enum


End Namespace
