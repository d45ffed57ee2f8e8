' Log message that follows a BulkOdbcAction. It stamps its start time when it is built, then reads
' both its end date and its style from the action, so each read shows the action's current state.
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices
Public Class BulkLogMessage
    Inherits IntervalLogMessage
    Private bulkAction As BulkOdbcAction
    Public Sub New(bulk As BulkOdbcAction, txt As String)
        MyBase.New(txt, MessageStyle.Informative)
        bulkAction = bulk
        Me.Date = DateTime.Now
    End Sub
    Public Overrides ReadOnly Property EndDate As Date?
        Get
            Return bulkAction.EndExecutionDate
        End Get
    End Property

    Protected Overrides Function GetTextStyle() As MessageType
        Return bulkAction.Status
    End Function

End Class
