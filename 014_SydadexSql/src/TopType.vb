''' <summary>
''' Three row-limit kinds; None is value 0 and the default.
''' </summary>
Public Enum TopType
None
Top
Duplicate
End Enum
