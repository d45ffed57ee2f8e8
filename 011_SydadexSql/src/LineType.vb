''' <summary>
''' Four line kinds with values 0 to 3 and Undefined as the zero default; Object is bracketed
''' because it is a VB keyword.
''' </summary>
Public Enum LineType
	Undefined
       [Object]
	Assignment
	PropertyName
End Enum
