Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICalendarProcess
    Property ProcessId As Integer
    Property [Date] As Date
    Property InitiallyPending As Integer
    Property Downloaded As Integer
    Property Processed As Integer
    Property NotProcessed As Integer
    Property Pending As Integer
    Property IsError As Boolean
    Property ExceptionMessage As String
    Property MsDuration As Integer
End Interface
