' Holds the outcome of a link test run: its start and end times and the result collection. The
' elapsed seconds and the number of results are derived from these on every read.
Imports System.Collections.Generic
Imports Sydadex.Sql

Public Class TestLinksInfo : Implements ITestLinksInfo
    ReadOnly Property Duration As Integer Implements ITestLinksInfo.Duration
        Get
            ' The fractional total seconds are converted to Integer by rounding, so 90.6 seconds
            ' reads as 91; an EndDate before StartDate gives a negative value.
            Return EndDate.Subtract(StartDate).TotalSeconds
        End Get
    End Property

    ReadOnly Property LinksCount As Integer Implements ITestLinksInfo.LinksCount
        Get
            ' Needs LinksResult to be set; the constructor assigns it from its argument.
            Return LinksResult.Count
        End Get
    End Property

    Public Property LinksResult As Dictionary Implements ITestLinksInfo.LinksResult
    Public Property StartDate As Date Implements ITestLinksInfo.StartDate
    Public Property EndDate As Date Implements ITestLinksInfo.EndDate

    Public Sub New(startDate As Date, endDate As Date, dic As Dictionary)
        Me.StartDate = startDate
        Me.EndDate = endDate
        LinksResult = dic
    End Sub
End Class
