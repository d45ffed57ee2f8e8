' Lists nine schema fields with implicit ordinals 0 to 8, ending with the four object counts and
' their total.
Namespace CronoViews

	Public Enum Schemas
		DatabaseName
		SchemaName
		SchemaOwner
		CharacterSet
		ViewsCount
		TablesCount
		FunctionsCount
		ProceduresCount
		ObjectsCount
	End Enum

End Namespace
