' Entity row for one Calendar processing run, holding its item counters, error flag and message,
' and duration in milliseconds. Its properties implement ICalendarProcessLog, whose attributes
' make ProcessId the primary key and mark every member as required.
Imports Sydadex.Sql

Public Class CalendarProcessLog
	Inherits Entity
	Implements ICalendarProcessLog

	Public Property ProcessId As Integer Implements ICalendarProcessLog.ProcessId
	Public Property [Date] As Date Implements ICalendarProcessLog.Date
	Public Property InitiallyPending As Integer Implements ICalendarProcessLog.InitiallyPending
	Public Property Downloaded As Integer Implements ICalendarProcessLog.Downloaded
	Public Property Processed As Integer Implements ICalendarProcessLog.Processed
	Public Property NotProcessed As Integer Implements ICalendarProcessLog.NotProcessed
	Public Property Pending As Integer Implements ICalendarProcessLog.Pending
	''' <summary>
	''' When true, ExceptionMessage holds the error reason.
	''' </summary>
	Public Property IsError As Boolean Implements ICalendarProcessLog.IsError
	Public Property ExceptionMessage As String Implements ICalendarProcessLog.ExceptionMessage
	Public Property MsDuration As Integer Implements ICalendarProcessLog.MsDuration
End Class
