''' <summary>
''' Four information categories, Tables at 0, then Routines, Columns and Statements.
''' </summary>
Friend Enum InformationType
	Tables
	Routines
	Columns
	Statements
End Enum
