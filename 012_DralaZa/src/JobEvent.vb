' Flat record of one job run, built from the job's final action so that it can be stored through
' SQL. It holds the event ID, log and issue links, job name, the main action's timing and status,
' and the local time zone.
Imports ValmeZo

<SDL("JOB EVENT")>
Public Class JobEvent

    Public Property Id As String
    Public Property Name As String
    Public Property TimeZone As String
    Public Property StartDate As Date
    ''' <summary>
    ''' This is copied from the main action's EndExecutionDate and may be Nothing.
    ''' </summary>
    Public Property EndDate As Date?
    Public Property Status As ActionStatus
    Public Property LogUrl As Uri
    Public Property IssueUrl As Uri

    'FOR SQL
    Public Sub New()

    End Sub

    Public Sub New(finalAction As JobFinalAction)

        Id = finalAction.NorterenEventId
        LogUrl = finalAction.LogUrl
        IssueUrl = finalAction.IssueUrl

        Dim jobAction = finalAction.Job
        Name = jobAction.Name

        With jobAction.MainAction
            StartDate = .StartExecutionDate
            EndDate = .EndExecutionDate
            Status = .Status
        End With

        ' The time zone is stored as the IANA code of the machine that builds the record, so
        ' StartDate and EndDate are read relative to it.
        TimeZone = TimeZoneInfo.Local.IanaCode

    End Sub

End Class
