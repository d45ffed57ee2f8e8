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
End Enum
