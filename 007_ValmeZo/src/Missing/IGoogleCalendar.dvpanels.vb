''' <summary>
''' The Google calendar that a setting points at, by its calendar ID (DorsaVel PanelGoogleCalendar
''' chooses it among the calendars of the signed-in account).
''' </summary>
Public Interface IGoogleCalendar
    Property CalendarID As String
End Interface
