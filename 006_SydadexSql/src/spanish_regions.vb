''' <summary>
''' Serves three embedded Spanish geography CSVs for regions, provinces and cities, each turned into
''' dialect-specific SQL by the CSV base class and marked with MiscCronoView.
''' </summary>
<Name("crono$spanish_regions")>
Public Class SpanishRegionsCronoView : Inherits CsvCronoView : Implements MiscCronoView


    ''' <summary>
    ''' Each view's columns come from its CSV header, since the base class returns no ColumnNames.
    ''' </summary>
    Public Overrides ReadOnly Property CSV As String
        Get
            Return EmbeddedResources.SpanishRegions
        End Get
    End Property

End Class

<Name("crono$spanish_provinces")>
Public Class SpanishProvincesCronoView : Inherits CsvCronoView : Implements MiscCronoView


    Public Overrides ReadOnly Property CSV As String
        Get
            Return EmbeddedResources.SpanishProvinces
        End Get
    End Property

End Class


<Name("crono$spanish_cities")>
Public Class SpanishCitiesCronoView : Inherits CsvCronoView : Implements MiscCronoView


    Public Overrides ReadOnly Property CSV As String
        Get
            Return EmbeddedResources.SpanishCities
        End Get
    End Property

End Class
