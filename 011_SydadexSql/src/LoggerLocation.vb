''' <summary>
''' Four values, 0 to 3, pairing initialization and finalization, first for procedures and then for
''' statements.
''' </summary>
Friend Enum LoggerLocation

	ProcedureInitialization
	ProcedureFinalization
	StatementInitialization
	StatementFinalization

End Enum
