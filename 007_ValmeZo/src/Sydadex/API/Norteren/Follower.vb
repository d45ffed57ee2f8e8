' Plain data holder linking a follower, whom they follow, and a role.
Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
	Public Class Follower
		Property Follower As String
		Property Following As String
		Property UserRole As String
	End Class
End Namespace
