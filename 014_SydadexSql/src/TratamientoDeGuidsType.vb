''' <summary>
''' Four modes: None at value 0, then Add, Remove and RemoveUnnecessary.
''' </summary>
Friend Enum TratamientoDeGuidsType
	None
	Add
	Remove
	RemoveUnnecessary
End Enum
