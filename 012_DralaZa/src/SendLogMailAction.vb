' Mails a job's log once the job finishes. The subject is the job name plus its error or ok mark.
' When the log was published to Norteren, the body is the evaluated log followed by the links from
' the final action and any GitHub issue URL. Otherwise the job's log expression is passed on as it
' is.
Imports System.Text
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class SendLogMailAction : Inherits EngineAction
    Private ReadOnly Job As JobAction
    Private ReadOnly JobFinalAction As JobFinalAction
    Public Sub New(final As JobFinalAction)
        JobFinalAction = final
        Job = final.Job
    End Sub
    Public Overrides Sub Invoke(engine As EngineContext)
        Dim hasError = Job.MainAction.IsError
        ' This logs the message only when the job has no log file for this engine.
        If Not Job.LogFile(engine) IsNot Nothing Then
            Logger.WriteLine(ThisLogHasNotBeenSaved)
        End If
        Dim subject = Job.Name
        If hasError Then
            subject = subject & Job.ErrorMark
        Else
            subject = subject & Job.OkMark
        End If

        Dim a = New SendMailAction() With {
            .ToAddresses = Job.SendLogTo,
            .Subject = subject.ToExpression,
            .Content = ActualLogContent(engine)
        }
        a.Execute(engine)
    End Sub

    Private Function ActualLogContent(engine As EngineContext) As Sql.IExpression(Of String)
        Dim info = JobFinalAction.LogSavedInfo()
        If info IsNot Nothing Then
            Dim sb As New StringBuilder
            sb.AppendLine(Job.LogContent.Evaluate(engine))
            sb.AppendLine()
            sb.AppendLine()
            sb.AppendLine(info)
            ' IssueUrl is set only if the issue step ran earlier in the final action's sequence.
            Dim u = Job.FinalAction?.Cast(Of JobFinalAction).IssueUrl
            If u IsNot Nothing Then
                sb.AppendLine($"{IssueCreatedColon} {u}")
            End If
            Return sb.ToString.ToExpression
        End If
        ' Without published links, the log expression is handed over unevaluated.
        Return Job.LogContent
    End Function

    Public Overrides Function ToString() As String
        Return String.Format(SendEmailParameterBetweenParentheses, String.Join(", ", Job.SendLogTo.EmptyIfNull))
    End Function
End Class
