' Maps a home-page JSON payload into a user profile and a list of projects. Each project also gets
' its own recent events, picked by id from a flat event list.
Imports ValmeZo
Imports Sydadex.Sql

Namespace Global.Sydadex.API.Norteren
Public Class HomeData
	Public Property Profile As NorterenUser
	Public Property Projects As IEnumerable(Of ProjectWithLastsEvents)

	Sub New()

	End Sub

	''' <summary>
	''' The JSON must contain Projects, LastEvents and Profile, because GetProperty throws when a
	''' property is missing. A list that fails to deserialise becomes empty.
	''' </summary>
	Sub New(json As Text.Json.JsonElement)
		Dim jsonProperty = json.GetProperty("Projects")
		Me.Projects = jsonProperty.ToString.TryJsonDeserialize(Of IEnumerable(Of ProjectWithLastsEvents)).EmptyIfNull

		jsonProperty = json.GetProperty("LastEvents")
		Dim lastEvent = jsonProperty.ToString.TryJsonDeserialize(Of IEnumerable(Of NorterenEvent)).EmptyIfNull
		' Events are matched to projects by NorterenId, and a project with no matching event gets
		' an empty list.
		For Each project In Me.Projects
			project.LastEvents = lastEvent.Where(Function(e) e.NorterenId = project.NorterenId).ToList
		Next

		jsonProperty = json.GetProperty("Profile")
		Me.Profile = jsonProperty.ToString.TryJsonDeserialize(Of NorterenUser)
	End Sub
End Class
End Namespace
