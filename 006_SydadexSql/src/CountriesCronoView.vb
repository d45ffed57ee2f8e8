''' <summary>
''' Serves the embedded countries CSV, which the CSV base class turns into dialect-specific SQL.
''' </summary>
<Name("crono$countries")>
Public Class CountriesCronoView : Inherits CsvCronoView : Implements MiscCronoView


    Public Overrides ReadOnly Property CSV As String
        Get
            Return EmbeddedResources.Countries
        End Get
    End Property

End Class
