' Holds a calendar event's identifier, title, description, dates and success flag. It is built
' either from a Google Calendar API event or from a data row whose columns are named after the
' properties.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports Google.Apis.Calendar.v3.Data
Public Class GoogleCalendarEvent
    Implements IGoogleCalendarEvent
    Public Sub New()

    End Sub
    Public Sub New(e As [Event])
        Me.Id = e.Id
        ' Success and Title come from extension helpers on the API event.
        Me.Success = e.IsSuccess
        Me.Title = e.GetSummaryWithoutSuccessPrefix
        Me.Description = e.Description
        ' Start must carry a DateTime, so a missing start or an all-day event with no DateTime
        ' throws here; EndDate may stay empty.
        Me.StartDate = (e.Start?.DateTime).Value
        Me.EndDate = e.End?.DateTime
    End Sub
    Public Sub New(dr As DataRow)
        ' Column names come from NameOf, so renaming a property renames the expected column; Id is
        ' not read from the row.
        Me.StartDate = dr.GetItem(Of DateTime)(NameOf(GoogleCalendarEvent.StartDate))
        Me.EndDate = dr.GetItem(Of DateTime)(NameOf(GoogleCalendarEvent.EndDate))
        Me.Success = dr.GetItem(Of Boolean)(NameOf(GoogleCalendarEvent.Success))
        Me.Title = dr.GetItem(Of String)(NameOf(GoogleCalendarEvent.Title))
        Me.Description = dr.GetItem(Of String)(NameOf(GoogleCalendarEvent.Description))
        ' Validation runs after loading: a start date flagged by IsMinDate is rejected, a missing
        ' end date defaults to the start, and a missing title is rejected.
        If Me.StartDate.IsMinDate Then Throw New SydadexException(Literals.ItIsNotPossibleToCreateTheGoogleEventBecauseIsNecessaryToSpecifyTheStartDateBetweenQuotes)
        If Me.EndDate.IsNull Then Me.EndDate = Me.StartDate
        If Me.Title Is Nothing Then Throw New SydadexException(Literals.ItIsNotPossibleToCreateTheGoogleEventBecauseIsNecessaryToSpecifyTheTitleBetweenQuotes)
    End Sub
    Public Property Id As String Implements IGoogleCalendarEvent.Id

    Public Property Title As String Implements IGoogleCalendarEvent.Title

    Public Property Description As String Implements IGoogleCalendarEvent.Description

    Public Property StartDate As Date Implements IGoogleCalendarEvent.StartDate

    Public Property EndDate As Date? Implements IGoogleCalendarEvent.EndDate

    Public Property Success As Boolean Implements IGoogleCalendarEvent.Success
End Class
