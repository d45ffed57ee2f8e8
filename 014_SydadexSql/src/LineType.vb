''' <summary>
''' Four line kinds; Undefined is value 0 and so the default.
''' </summary>
Public Enum LineType
Undefined
[Object]
Assignment
PropertyName
End Enum
