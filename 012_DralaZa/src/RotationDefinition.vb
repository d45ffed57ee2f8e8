' Decides which dated backups to keep: the newest Daily dates, plus the newest Weekly Sundays and
' Monthly first-of-month dates, and marks everything else for purging.
Imports Sydadex.Sql

<SDL("ROTATION")>
Public Class RotationDefinition
    Public Property Daily As Integer = 10
    Public Property Weekly As Integer = 0
    Public Property Monthly As Integer = 0

    Private ReadOnly KeepDayOfWeek As DayOfWeek = DayOfWeek.Sunday
    Private ReadOnly KeepDayNumber As Integer = 1

    Public Sub New()
    End Sub
    Public Sub New(days As Integer)
        Me.Daily = days
        Me.Weekly = 0
        Me.Monthly = 0
    End Sub

    Friend Function GetDatesToKeep(allDates As IEnumerable(Of Date)) As IEnumerable(Of Date)

        Dim result As New List(Of Date)

        result.AddRange(allDates.OrderByDescending(Function(d) d).Take(Me.Daily))
        result.AddRange(allDates.Where(Function(d) d.DayOfWeek = KeepDayOfWeek).OrderByDescending(Function(d) d).Take(Me.Weekly))
        result.AddRange(allDates.Where(Function(d) d.Day = KeepDayNumber).OrderByDescending(Function(d) d).Take(Me.Monthly))

        ' The three sets can overlap, so duplicates are removed; with Daily=10 and Weekly=2 over
        ' 20 daily files, the 10 newest survive plus any of the two newest Sundays not already
        ' among them.
        Return result.Distinct.OrderByDescending(Function(d) d).ToList
    End Function
    Friend Function GetDatesToPurge(allDates As IEnumerable(Of Date)) As IEnumerable(Of Date)
        ' Returned oldest first; with the defaults (Daily=10, others 0) and 15 files, the 5 oldest
        ' are purged.
        Return allDates.Except(GetDatesToKeep(allDates)).OrderBy(Function(d) d).Select(Function(d) d).ToList
    End Function
End Class
