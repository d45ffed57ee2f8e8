' Buffers log lines in memory and mails them all together as one admin message.
Imports Sydadex.Sql
Public Class VerySimpleLog
    Inherits SimpleLog

    Private items As New List(Of String)

    Public Sub WriteLog(text As String)
        items.Add(text)
    End Sub

    Public Sub Send(subject As String)
        AwsAmazon.TrySendMailToAdmin(subject, items.JoinLines)
    End Sub

End Class
