' Holds display switches for a chart. AnimateChart is nullable so it can be left unset, while the
' other switches default to False and Palette to ChartPalette.Default.
Imports Sydadex.Sql

<SDL("CHART APPEARANCE")>
<DontSerializeDefaultProperties>
Public Class ChartAppearance

    Public Property AllowHorizontalNavigation As Boolean
    Public Property AllowVerticalNavigation As Boolean
    Public Property ArgumentsSwapped As Boolean
    Public Property ShowLabels As Boolean
    Public Property AnimateChart As Boolean?
    Public Property ShowMarkers As Boolean
    Public Property [ShowCrosshairLines] As Boolean
    Public Property Palette As ChartPalette = ChartPalette.Default

End Class
