' Lists six routine fields with implicit ordinals 0 to 5, from DatabaseName (0) to LastAltered
' (5).
Namespace CronoViews

	Public Enum Routines
		DatabaseName
		SchemaName
		RoutineName
		RoutineType
        RoutineDefinition
		LastAltered
	End Enum


End Namespace
