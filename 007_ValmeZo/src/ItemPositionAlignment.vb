''' <summary>
''' Alignment along an edge: Start, Center or End, with End bracketed because it is a keyword.
''' </summary>
Public Enum ItemPositionAlignment
    Start
    Center
    [End]
End Enum
