''' <summary>
''' Two serialization layouts: Normal at value 0, or InOneLine.
''' </summary>
Public Enum SerializationModes
Normal
InOneLine
End Enum
