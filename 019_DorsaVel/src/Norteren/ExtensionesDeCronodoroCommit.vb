' Filters commits to a time window counted from Date.Today, with ApplyFilter applying whichever
' predicate Predicate picks for the TimeFilter value. Each lambda reads Date.Today when it runs,
' not when it is built.
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Sql

Namespace Norteren

Public Module ExtensionesDeCronodoroCommit

    <Runtime.CompilerServices.Extension>
    Public Function ApplyFilter(items As IEnumerable(Of CronodoroCommit), filter As TimeFilter) As IEnumerable(Of CronodoroCommit)
        Return items.Where(Predicate(filter))
    End Function

    Public Function Predicate(filter As TimeFilter) As Func(Of CronodoroCommit, Boolean)
        Select Case filter
            Case TimeFilter.All
                Return Function(commit) True
            Case TimeFilter.Today
                Return Function(commit) commit.Date = Date.Today
            Case TimeFilter.Yesterday
                Return Function(commit) commit.Date = Date.Today.AddDays(-1)
            Case TimeFilter.ThisWeek
                Return Function(commit) commit.Date.Year = Date.Today.Year AndAlso commit.Date.IsoWeek() = Date.Today.IsoWeek()
            Case TimeFilter.PreviousWeek
                ' Year and week both come from the day seven days back, so the previous week is
                ' taken from one shifted date.
                Return Function(commit) commit.Date.Year = Date.Today.AddDays(-7).Year AndAlso commit.Date.IsoWeek() = Date.Today.AddDays(-7).IsoWeek()
            Case TimeFilter.ThisMonth
                Return Function(commit) commit.Date.FirstDayOfTheMonth() = Date.Today.FirstDayOfTheMonth()
            Case TimeFilter.PreviousMonth
                ' AddMonths clamps to the month's last day, so on 31 March the reference becomes
                ' 28 or 29 February before reduction.
                Return Function(commit) commit.Date.FirstDayOfTheMonth() = Date.Today.AddMonths(-1).FirstDayOfTheMonth()
            ' Any TimeFilter value without a case here throws.
            Case Else
                Throw New NotImplementedException()
        End Select
    End Function

End Module

End Namespace
