' Lists eleven routine-parameter fields with implicit ordinals 0 to 10, in declaration order.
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
