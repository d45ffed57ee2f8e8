''' <summary>
''' Values run from VeryHigh (0) to NoDeserialize (4), so comparisons by value follow this
''' order.
''' </summary>
Public Enum SerializationPriorities
       VeryHigh
       High
	Normal
	Low
	NoDeserialize
End Enum
