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
End Enum
