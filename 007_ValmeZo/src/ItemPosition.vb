''' <summary>
''' Five placements for an item: the four sides or Center.
''' </summary>
Public Enum ItemPosition
    Left
    Right
    Top
    Bottom
    Center
End Enum
