' Names the fields of a routine row, DatabaseName at 0 through LastAltered at 5.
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
