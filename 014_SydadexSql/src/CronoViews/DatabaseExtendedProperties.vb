' Names the three fields of a database extended-property row, valued 0 to 2.
Namespace CronoViews
	Public Enum DatabaseExtendedProperties
		DatabaseName
		ExtendedPropertyName
		ExtendedPropertyValue
	End Enum
End Namespace
