' Buffers log text in memory, and Send mails all buffered lines, joined one per line, under the
' given subject.
Imports Sydadex.Sql

Public Class VerySimpleLog
    Implements SimpleLog
    Dim items As New List(Of String)

    Sub WriteLog(text As String) Implements SimpleLog.WriteLog
        items.Add(text)
    End Sub

    Public Sub Send(subject As String)
        Statics.SystemMail.TrySendMessageSydadex(subject, items.JoinLines, Nothing)
    End Sub
End Class
