' Records a failure as an Entity. The Exception constructor stamps the local current time, the
' current session and the exception's short and full messages. The parameterless constructor
' leaves every property at its default, and neither constructor sets ExceptionId.
Imports Sydadex.Sql

Public Class CalendarException
    Inherits Entity
    Implements ICalendarException
    Property ExceptionId As Integer Implements ICalendarException.ExceptionId
    Property Session As SessionEntity Implements ICalendarException.Session
    Property [Date] As Date Implements ICalendarException.Date
    Property [Message] As String Implements ICalendarException.Message
    Property [FullMessage] As String Implements ICalendarException.FullMessage
    Public Sub New()
    End Sub

    Public Sub New(ex As Exception)
        [Date] = Date.Now
        Session = SessionEntity.Current
        Me.Message = ex.Message
        FullMessage = ex.FullMessage
    End Sub
End Class
