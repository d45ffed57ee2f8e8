' A plain data record, an Entity implementing ICalendarProcess, holding a date, five integer
' counts, an error flag with its message and an integer duration. It has no logic, so any
' consistency between the counts depends on the code that fills it.
Imports Sydadex.Sql

Public Class CalendarProcess
    Inherits Entity
    Implements ICalendarProcess
    Property ProcessId As Integer Implements ICalendarProcess.ProcessId
    Property [Date] As Date Implements ICalendarProcess.Date
    Property [InitiallyPending] As Integer Implements ICalendarProcess.InitiallyPending
    Property Downloaded As Integer Implements ICalendarProcess.Downloaded

    Property [Processed] As Integer Implements ICalendarProcess.Processed
    Property [NotProcessed] As Integer Implements ICalendarProcess.NotProcessed
    Property [Pending] As Integer Implements ICalendarProcess.Pending
    Property [IsError] As Boolean Implements ICalendarProcess.IsError
    Property [ExceptionMessage] As String Implements ICalendarProcess.ExceptionMessage
    Property [MsDuration] As Integer Implements ICalendarProcess.MsDuration
End Class
