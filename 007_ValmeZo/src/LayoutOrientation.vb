''' <summary>
''' Layout modes, from Horitzontal at 0 through Terminal at 4.
''' </summary>
Public Enum LayoutOrientation
    Horitzontal
    Vertical
    Tabbed
    Sheet
    Terminal
End Enum
