''' <summary>
''' Twelve placements: the four sides, each with two corner-biased variants.
''' </summary>
Public Enum ItemFullPosition
    Top
    TopLeft
    TopRight
    Left
    LeftTop
    LeftBottom
    Bottom
    BottomLeft
    BottomRight
    Right
    RightTop
    RightBottom
End Enum
