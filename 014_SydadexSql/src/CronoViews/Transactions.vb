' Active transaction fields, SesionId at 0 through ParentQuery at 12, including blocking state and
' query text.
Namespace CronoViews

	Public Enum Transactions
		SesionId
		HostName
		DatabaseName
		LoginName
		StartTime
		RunningSeconds
		SpaceUsed
		TransactionState
		TransactionType
		BlockState
		BlockingSessionId
		CurrentQuery
		ParentQuery
	End Enum
End Namespace
