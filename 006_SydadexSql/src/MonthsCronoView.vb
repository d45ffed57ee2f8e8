''' <summary>
''' Serves the embedded months CSV as a stable calendar view, turned into SQL by the CSV base.
''' </summary>
<Name(CronoViewName.Months)>
Public Class MonthsCronoView : Inherits CsvCronoView : Implements CalendarCronoView, StableCronoView

    Public Overrides ReadOnly Property CSV As String
        Get
            Return EmbeddedResources.Months
        End Get
    End Property

End Class
