''' <summary>
''' Defines the service's controller calls over four abstract transport verbs (Get, Delete, Post and
''' Put), leaving how requests are sent to subclasses. Each controller method only builds a relative
''' path, mostly with String.Format, picks the verb, and names the request and response types. For
''' example, ReadEvent("p1", "e9") becomes Get of "v1/events/p1/e9". Event calls use "v1/events",
''' project and follower calls use "v1/calendars", and page reads use "pages". DeleteFollower posts
''' with no body, its username carried in the path. ValidateToken and GetUserByMail build paths with
''' a leading slash, unlike every other method.
''' </summary>
Public MustInherit Class NorterenControllerClientBase
	Public MustOverride Function [Get](Of T)(path As String) As T
	Public MustOverride Function Delete(Of T)(path As String) As T
	Public MustOverride Function Post(Of T1, T2)(path As String, Optional obj As T1 = Nothing) As T2
	Public MustOverride Function Put(Of T1, T2)(path As String, Optional obj As T1 = Nothing) As T2

	' Controller implementations
	Public Function ReadEvent(projectId As String, eventId As String) As API.Norteren.[Event]
		Return [Get](Of API.Norteren.[Event])(String.Format("v1/events/{0}/{1}", projectId, eventId))
	End Function

	Public Function UpdateEvent(projectId As String, eventId As String, obj As [API].Norteren.[Event]) As API.Norteren.[Event]
		Return Put(Of API.Norteren.[Event], API.Norteren.[Event])(String.Format("v1/events/{0}/{1}", projectId, eventId), obj)
	End Function

	Public Function CreateEvent(projectId As String, obj As API.Norteren.[Event]) As API.Norteren.[Event]
		Return Post(Of API.Norteren.[Event], API.Norteren.[Event])(String.Format("v1/events/{0}", projectId), obj)
	End Function

	Public Function DeleteEvent(projectId As String, eventId As String) As JsonMessage
		Return [Delete](Of JsonMessage)(String.Format("v1/events/{0}/{1}", projectId, eventId))
	End Function

	Public Function GetPageHome() As API.Norteren.HomeData
		Return [Get](Of API.Norteren.HomeData)("pages/home")
	End Function

	Public Function GetPageInfoProjectFromId(projectId As String) As API.Norteren.ProjectInfo
		Return [Get](Of API.Norteren.ProjectInfo)(String.Format("pages/info/{0}", projectId))
	End Function

	Public Function GetPageInfoProject(username As String, shortName As String) As API.Norteren.ProjectInfo
		Return [Get](Of API.Norteren.ProjectInfo)(String.Format("pages/info/{0}/{1}", username, shortName))
	End Function

	Public Function GetPageCalendar(projectId As String) As API.Norteren.CalendarData
		Return [Get](Of API.Norteren.CalendarData)(String.Format("pages/calendar/{0}", projectId))
	End Function

	Public Function GetPageProject(projectId As String) As API.Norteren.ProjectData
		Return [Get](Of API.Norteren.ProjectData)(String.Format("pages/project/{0}", projectId))
	End Function

	Public Function ReadProject(projectId As String) As API.Norteren.Project
		Return [Get](Of API.Norteren.Project)(String.Format("v1/calendars/{0}", projectId))
	End Function

	Public Function UpdateProject(projectId As String, obj As [API].Norteren.Project) As API.Norteren.Project
		Return Put(Of API.Norteren.Project, API.Norteren.Project)(String.Format("v1/calendars/{0}", projectId), obj)
	End Function

	Public Function AddFollower(projectId As String, obj As API.Norteren.NorterenUser) As API.Norteren.Follower
		Return Post(Of API.Norteren.NorterenUser, API.Norteren.Follower)(String.Format("v1/calendars/{0}/add-follower", projectId), obj)
	End Function

	Public Function DeleteFollower(projectId As String, username As String) As JsonMessage
		Return Post(Of Object, JsonMessage)(String.Format("v1/calendars/{0}/delete-follower/{1}", projectId, username), Nothing)
	End Function

	Public Function UpdateFollower(projectId As String, obj As API.Norteren.Follower) As API.Norteren.Follower
		Return Post(Of API.Norteren.Follower, API.Norteren.Follower)(String.Format("v1/calendars/{0}/update-follower", projectId), obj)
	End Function

	Public Function ValidateToken(token As String) As JsonMessage
		Return [Get](Of JsonMessage)($"/v1/token/{token}")
	End Function

	Public Function GetUserByMail(mail As String) As API.Norteren.NorterenUser
		Return [Get](Of API.Norteren.NorterenUser)($"/v1/users/get-by-mail/{mail}")
	End Function
End Class
