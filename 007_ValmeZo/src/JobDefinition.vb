Imports System.Collections.Generic
Imports System.Net.Mail
Imports Sydadex.Sql

Public Class JobDefinition
    ''' <summary>
    ''' Saving to Norteren and keeping a log are both on unless turned off. The default marks are
    ''' empty for success and " (ERROR)" for failure.
    ''' </summary>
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
