''' <summary>
''' Four setting kinds: Always at value 0, then OnInsert, OnUpdate and OnMissing.
''' </summary>
Friend Enum SettingType
Always
OnInsert
OnUpdate
OnMissing
End Enum
