''' <summary>
''' Underline styles, numbered 0 (None) to 13 (ThickLongDashed) in declaration order.
''' </summary>
<Serializable> Public Enum UnderlineTypes
    None
    [Single]
    [Double]
    LongDashed
    Dotted
    Dashed
    DashDotted
    DashDotDotted
    ThickSingle
    ThickDotted
    ThickDashed
    ThickDashDotted
    ThickDashDotDotted
    ThickLongDashed
End Enum
