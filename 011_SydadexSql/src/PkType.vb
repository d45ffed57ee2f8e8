''' <summary>
''' None is 0, the default when no key generation applies.
''' </summary>
Public Enum PkType
	[None]
	AutoIncrement
End Enum
