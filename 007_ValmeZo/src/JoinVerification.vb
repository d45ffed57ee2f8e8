' Holds the result of checking a join: a message, a result style, an optional duration, and the
' time the result was created.
Imports Sydadex.Sql

Public Class JoinVerification
    Implements IJoinVerification

    Public Property Message As String Implements IJoinVerification.Message

    Public Property ResultType As Sydadex.Sql.MessageStyle Implements IJoinVerification.ResultType

    Public Property [Date] As Date Implements IJoinVerification.Date
    Public Property Duration As Double? Implements IJoinVerification.Duration

    Public Sub New()
        [Date] = Date.Now
    End Sub

    Public Sub New(msg As String, result As Sydadex.Sql.MessageStyle, duration As Double?)
        [Date] = Date.Now
        ' A null or empty message is not assigned, so Message keeps its default.
        If msg.IsNullOrEmpty = False Then Message = msg
        ResultType = result
        Me.Duration = duration
    End Sub
End Class
