' Log message that wraps an Action and times it. Invoke stamps the start, runs the action and sets
' EndDate in Finally, so EndDate is set even when the action throws, and the exception still
' reaches the caller.
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices
Public Class TaskLogMessage
    Inherits IntervalLogMessage

    Private taskAction As Action
    Public Sub New(action As Action, msg As String)
        MyBase.New(msg, MessageStyle.Informative)
        Me.taskAction = action
        Me.Text = msg

    End Sub
    Public Overrides ReadOnly Property EndDate As Date?
        Get
            Return _EndDate
        End Get
    End Property
    Private _EndDate As Date?
    Public Sub Invoke()
        Me.Date = DateTime.Now
        Try
            taskAction.Invoke()
        Catch ex As Exception
            Throw
        Finally
            _EndDate = DateTime.Now
        End Try

    End Sub
End Class
