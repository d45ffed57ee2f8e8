''' <summary>
''' Workflow is 0 and therefore the default. There is no None member.
''' </summary>
Public Enum WorkflowType
Workflow
Parallel
Async
Table
Procedure
File
Bulk
Wait
	' Names ValmeZo gives the kinds above.
	Group = Workflow
	Psi = File
	Storeprocedure = Procedure
	Trigger = Table
	NoWaitContainer = Async
	' Names the ETL editor gives them.
	Query = Workflow
	Conditional = Parallel
	ViewExtraction = Table
	StoredProcedure = Procedure
	External = File
	LoadTable = Bulk
End Enum
