''' <summary>
''' Three values: None as the zero default, then Top (1) and Duplicate (2).
''' </summary>
Public Enum TopType
	None
	Top
	Duplicate
End Enum
