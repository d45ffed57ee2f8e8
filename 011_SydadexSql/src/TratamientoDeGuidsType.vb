''' <summary>
''' Four modes: None as the zero default, then Add, Remove and RemoveUnnecessary as 1 to 3.
''' </summary>
Friend Enum TratamientoDeGuidsType
	None
	Add
	Remove
	RemoveUnnecessary
End Enum
