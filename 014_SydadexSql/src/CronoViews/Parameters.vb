' Names the fields of a routine parameter row, DatabaseName at 0 through DatetimePrecision at 10.
Namespace CronoViews
Public Enum Parameters

		DatabaseName
		SchemaName
		RoutineName
		Position
		ParameterMode
		ParameterName
		DataType
		MaxLength
		NumericPrecision
		NumericScale
		DatetimePrecision
	End Enum

End Namespace
