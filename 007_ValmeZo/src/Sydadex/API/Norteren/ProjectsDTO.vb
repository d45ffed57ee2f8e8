' Plain data holders for the user, follower and project records exchanged with the Norteren API.
' They have only auto-properties and no behaviour, so serialisation fills and reads them by
' property name. NorterenFollower and NorterenProject both carry a UserRole.
Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
Public Class NorterenUser
	Public Property Username As String
	Public Property Name As String
	Public Property ShortName As String
	Public Property Mail As String
End Class

Public Class NorterenFollower
	Public Property Follower As String
	Public Property Name As String
	Public Property Mail As String
	Public Property UserRole As UserRole
End Class

Public Class NorterenProject
	Public Property Code As String
	Public Property ShortName As String
	Public Property NorterenId As String
	Public Property OwnerId As String
	Public Property OwnerShortName As String
	Public Property Owner As String
	Public Property Name As String
	Public Property Description As String
	Public Property TimeZone As String
	Public Property UserRole As UserRole
	Public Property IsAdmin As Boolean
	Public Property IsOwned As Boolean
	Public Property GitHubOwner As String
	Public Property RepositoryName As String
	Public Property RepositoryLocation As String
	Public Property SydadexAIServer As String
	Public Property Token As String
End Class
End Namespace
