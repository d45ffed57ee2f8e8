''' <summary>
''' Five priority levels, VeryHigh at value 0 and NoDeserialize last at 4.
''' </summary>
Public Enum SerializationPriorities
VeryHigh
High
Normal
Low
NoDeserialize
End Enum
