''' <summary>
''' Four logging points: a procedure's start and end, then a statement's start and end.
''' </summary>
Friend Enum LoggerLocation
ProcedureInitialization
ProcedureFinalization
StatementInitialization
StatementFinalization
End Enum
