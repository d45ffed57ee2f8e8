''' <summary>
''' Chart style for a range: Line (0), Area or Bar.
''' </summary>
<Serializable> Public Enum RangeChartType
    Line
    Area
    Bar
End Enum
