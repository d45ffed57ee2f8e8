Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICalendarException
    Property ExceptionId As Integer
    Property Session As SessionEntity
    Property [Date] As Date
    Property Message As String
    Property FullMessage As String
End Interface
