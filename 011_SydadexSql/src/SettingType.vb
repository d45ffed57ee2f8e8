''' <summary>
''' Four setting occasions with implicit values 0 to 3, and Always is the zero default.
''' </summary>
Friend Enum SettingType
	Always
	OnInsert
	OnUpdate
	OnMissing
End Enum
