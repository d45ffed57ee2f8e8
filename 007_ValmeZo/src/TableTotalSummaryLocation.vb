''' <summary>
''' Total summary location: None (0), Top or Bottom.
''' </summary>
<Serializable> Public Enum TableTotalSummaryLocation
    None
    Top
    Bottom
End Enum
