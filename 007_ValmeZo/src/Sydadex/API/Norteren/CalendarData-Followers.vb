' Plain data shapes for calendar service responses and requests, holding only public properties
' and no logic. CalendarData is the calendar page result, combining project fields with lists of
' followers and events. HomeData_Projects is one home page entry, carrying its most recent event.
Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
	Public Class HomeData_Projects
		Property Id As String
		Property Code As String
		Property Name As String
		Property Description As String
		Property IsPrivate As Boolean
		Property Owner As String
		Property OwnerId As String
		Property IsOwned As Boolean
		Property SupportUrl As String
		Property Server As String
		Property RepositoryLocation As String
		''' <summary>
		''' Reuses the ProjectData_LastEvents shape rather than defining its own.
		''' </summary>
		Property LastEvent As ProjectData_LastEvents
	End Class

	Public Class Project
		Property Id As String
		Property Name As String
		Property ShortName As String
		Property Description As String
		Property TimeZone As String
		Property OwnerId As String
		Property GithubOwner As String
		Property RepositoryName As String
		Property IsPrivate As Boolean
		''' <summary>
		''' Carries a token string as part of the project record read and written through the
		''' calendars path.
		''' </summary>
		Property Token As String
		Property SupportUrl As String
		Property Server As String
		Property ProjectCode As String
		Property RepositoryLocation As String
		Property SydadexAiServer As String
	End Class

	Public Class CalendarData
		Property Id As String
		Property Code As String
		Property Name As String
		Property ShortName As String
		Property Description As String
		Property TimeZone As String
		Property IsPrivate As Boolean
		Property Owner As String
		Property OwnerId As String
		Property IsOwned As Boolean
		Property IsFollowed As Boolean
		''' <summary>
		''' Follower entries reuse the ProjectData_Followers shape.
		''' </summary>
		Property Followers As IEnumerable(Of ProjectData_Followers)
		Property Events As IEnumerable(Of CalendarData_Events)
	End Class

	Public Class CalendarData_Events
		Property Id As String
		Property TimeZone As String
		Property Name As String
		''' <summary>
		''' Start, end and duration are nullable, so an event may lack any of them.
		''' </summary>
		Property StartDate As DateTimeOffset?
		Property EndDate As DateTimeOffset?
		Property Status As String
		Property Duration As Decimal?
	End Class
End Namespace
