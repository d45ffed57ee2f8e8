' Schema fields with per-kind object counts, DatabaseName at 0 through ObjectsCount at 8.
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
