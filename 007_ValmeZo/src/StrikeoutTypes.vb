''' <summary>
''' Strikeout style: None (0), Single or Double; those two are bracketed as keywords.
''' </summary>
<Serializable> Public Enum StrikeoutTypes
    None
    [Single]
    [Double]
End Enum
