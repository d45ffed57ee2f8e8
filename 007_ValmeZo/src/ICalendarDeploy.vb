' Contract for deployment records: DeployCode is the primary key, and all four read-only
' properties are required.
Imports Sydadex.Sql

Public Interface ICalendarDeploy
	<PrimaryKey, IsRequired> ReadOnly Property DeployCode As Integer
	<IsRequired> ReadOnly Property [Date] As Date
	<IsRequired> ReadOnly Property Version As String
	<IsRequired> ReadOnly Property DeployHash As String
End Interface
