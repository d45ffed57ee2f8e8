''' <summary>
''' Series style for range charts: a line, an area or bars.
''' </summary>
Public Enum RangeChartType
    Line
    Area
    Bar
End Enum
