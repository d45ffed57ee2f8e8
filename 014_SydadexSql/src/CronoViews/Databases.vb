' Names database property fields, DatabaseName at 0 through IsSystemDatabase at 10.
Namespace CronoViews
Public Enum Databases
	DatabaseName
	CreationDate
	CompatibilityLevel
	CollationName
	UserAccess
	IsReadOnly
	IsAutoShrink
	State
	RecoveryModel
	Containment
	IsSystemDatabase
End Enum
End Namespace
