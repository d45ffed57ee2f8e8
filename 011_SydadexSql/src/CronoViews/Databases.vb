' Lists eleven database fields with implicit ordinals 0 to 10, from DatabaseName (0) to
' IsSystemDatabase (10).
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
