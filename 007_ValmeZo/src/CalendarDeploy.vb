' Entity row for one deployment of the Calendar data model, storing its timestamp, assembly
' version and deploy hash through ICalendarDeploy.
Imports Sydadex.Sql

Public Class CalendarDeploy
	Inherits Entity
	Implements ICalendarDeploy

	Public Property DeployCode As Integer Implements ICalendarDeploy.DeployCode
	Public Property [Date] As Date Implements ICalendarDeploy.Date
	Public Property Version As String Implements ICalendarDeploy.Version
	Public Property DeployHash As String Implements ICalendarDeploy.DeployHash
End Class
