''' <summary>
''' Primary key generation: None at value 0, or AutoIncrement.
''' </summary>
Public Enum PkType
None
AutoIncrement
End Enum
