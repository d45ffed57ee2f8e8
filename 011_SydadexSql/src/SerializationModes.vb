''' <summary>
''' Normal is 0, the default, and InOneLine is 1.
''' </summary>
Public Enum SerializationModes
	Normal
	[InOneLine]
End Enum
