' Names the fields of a procedure row, DataBaseName at 0 through LastExecutedDate at 11.
Namespace CronoViews

	Public Enum Procedures
		DataBaseName
		SchemaName
		ProcedureName
		ProcedureType
		LastAltered
		Hash
		LoadType
		SchemaTableName
		TableName
		CronoVersion
		UserName
		LastExecutedDate
	End Enum

End Namespace
