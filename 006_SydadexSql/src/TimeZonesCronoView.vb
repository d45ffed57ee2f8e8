''' <summary>
''' Serves the raw embedded time-zone CSV that CronoTimeZone parses, and its header row supplies the
''' column names.
''' </summary>
<Name("Crono$time_zones")>
Public Class TimeZonesCronoView : Inherits CsvCronoView : Implements CalendarCronoView

    Public Overrides ReadOnly Property CSV As String
        Get
            Return EmbeddedResources.WindowsTimeZones
        End Get
    End Property

End Class
