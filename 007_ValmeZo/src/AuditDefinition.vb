' Settings for auditing a job: flags for saving to Norteren and keeping a log, and mail recipients
' for all, failed and successful runs. It also holds OK and error marks, plus log-content and
' condition expressions.
Imports System.Net.Mail
Imports Sydadex.Sql

Public Class AuditDefinition
    Public Property SaveToNorteren As Boolean = True
    Public Property SaveLog As Boolean = True
    Public Property JobName As String
    Public Property SendLogTo As List(Of MailAddress)
    Public Property SendFailureLogTo As List(Of MailAddress)
    Public Property SendSuccessLogTo As List(Of MailAddress)
    Public Property OkMark As String = String.Empty
    Public Property ErrorMark As String = " (ERROR)"

    Public Property LogContent As IExpression(Of String)
    Public Property Condition As IExpression(Of Boolean)

End Class
