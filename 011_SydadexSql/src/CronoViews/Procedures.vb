' Lists twelve procedure fields with implicit ordinals 0 to 11, from DataBaseName (0) to
' LastExecutedDate (11).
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
