' Wraps a user-scoped service in typed calls. Each method builds a relative route from its
' arguments. It hands that route, with an optional filter or a payload object, to a helper
' inherited from UserApiService, and returns either a typed result or the helper's string result.
' Routes fall under four roots: Users, Projects, Events and Issues. The classes after the service
' only carry properties that shape those results, with the report types nesting collections of
' per-date and per-item rows. The service holds no state of its own beyond what the base
' constructors receive.
Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
Public Class CatalogUserApiService
  Inherits UserApiService

  ''' <summary>
  ''' Passes the metadata service and authenticated user straight to the base constructor, so every
  ''' later call runs with whatever context the base class keeps from them.
  ''' </summary>
  Public Sub New(api As MetadataApiService, user As AuthenticatedUser)
    MyBase.New(api, user)
  End Sub

  ''' <summary>
  ''' Second way to build the service, from a catalog object instead of a service and user pair; the
  ''' choice of constructor is the caller's and nothing here checks it.
  ''' </summary>
  Public Sub New(cat As ICommonCatalog)
    MyBase.New(cat)
  End Sub

  ''' <summary>
  ''' Token and filter pass through unchanged, so GetUserByToken("abc") requests
  ''' "Users/get-by-token/abc".
  ''' </summary>
  Public Function GetUserByToken(token As String, Optional filter As Object = Nothing) As NorterenUser
    Return GetObject(Of NorterenUser)($"Users/get-by-token/{token}", filter)
  End Function

  Public Function GetUserData(username As String, Optional filter As Object = Nothing) As NorterenUser
    Return GetObject(Of NorterenUser)($"Users/{username}", filter)
  End Function

  ''' <summary>
  ''' Insert and update use the same "Users/{username}" route and differ only in which inherited
  ''' helper, Post or Put, receives the object.
  ''' </summary>
  Public Function InsertUserData(username As String, obj As NorterenUser) As String
    Return Post(Of NorterenUser)($"Users/{username}", obj)
  End Function

  Public Function UpdateUserData(username As String, obj As NorterenUser) As String
    Return Put(Of NorterenUser)($"Users/{username}", obj)
  End Function

  Public Function DeleteUserData(username As String) As String
    Return Delete($"Users/{username}")
  End Function

  ''' <summary>
  ''' Follower routes nest the calendar under the user, so GetFollower("ana", "main") resolves to
  ''' "Users/ana/follow/main".
  ''' </summary>
  Public Function GetFollower(username As String, calendar As String, Optional filter As Object = Nothing) As Follower
    Return GetObject(Of Follower)($"Users/{username}/follow/{calendar}", filter)
  End Function

  Public Function InsertFollower(username As String, calendar As String, obj As Follower) As String
    Return Post(Of Follower)($"Users/{username}/follow/{calendar}", obj)
  End Function

  Public Function UpdateFollower(username As String, calendar As String, obj As Follower) As String
    Return Put(Of Follower)($"Users/{username}/follow/{calendar}", obj)
  End Function

  Public Function DeleteFollower(username As String, calendar As String) As String
    Return Delete($"Users/{username}/follow/{calendar}")
  End Function

  ''' <summary>
  ''' The literal "home" segment comes before the username, giving "Users/home/ana" rather than the
  ''' "Users/ana/..." shape used by the user-data calls.
  ''' </summary>
  Public Function GetHomeData(username As String, Optional filter As Object = Nothing) As HomeData
    Return GetObject(Of HomeData)($"Users/home/{username}", filter)
  End Function

  Public Function GetUserByMail(mail As String, Optional filter As Object = Nothing) As NorterenUser
    Return GetObject(Of NorterenUser)($"Users/get-by-mail/{mail}", filter)
  End Function

  ''' <summary>
  ''' Projects are addressed by the calendar value alone, and the get, insert, update and delete
  ''' calls all share the route "Projects/{calendar}".
  ''' </summary>
  Public Function GetProject(calendar As String, Optional filter As Object = Nothing) As Project
    Return GetObject(Of Project)($"Projects/{calendar}", filter)
  End Function

  Public Function InsertProject(calendar As String, obj As Project) As String
    Return Post(Of Project)($"Projects/{calendar}", obj)
  End Function

  Public Function UpdateProject(calendar As String, obj As Project) As String
    Return Put(Of Project)($"Projects/{calendar}", obj)
  End Function

  Public Function DeleteProject(calendar As String) As String
    Return Delete($"Projects/{calendar}")
  End Function

  Public Function GetProjectByToken(token As String, Optional filter As Object = Nothing) As ProjectByToken
    Return GetObject(Of ProjectByToken)($"Projects/get-by-token/{token}", filter)
  End Function

  Public Function GetCalendarData(calendar As String, Optional filter As Object = Nothing) As CalendarData
    Return GetObject(Of CalendarData)($"Projects/calendar/{calendar}", filter)
  End Function

  Public Function GetProjectData(calendar As String, Optional filter As Object = Nothing) As ProjectData
    Return GetObject(Of ProjectData)($"Projects/project/{calendar}", filter)
  End Function

  ''' <summary>
  ''' Month is taken as a string and inserted as is, so GetMonthlyReport("alpha", "03") requests
  ''' "Projects/report/alpha/03" with no parsing or range check here.
  ''' </summary>
  Public Function GetMonthlyReport(calendar As String, month As String, Optional filter As Object = Nothing) As MonthlyReport
    Return GetObject(Of MonthlyReport)($"Projects/report/{calendar}/{month}", filter)
  End Function

  ''' <summary>
  ''' The only project route keyed by username and project name rather than by calendar.
  ''' </summary>
  Public Function GetProjectInfo(username As String, projectName As String, Optional filter As Object = Nothing) As ProjectInfo
    Return GetObject(Of ProjectInfo)($"Projects/info/{username}/{projectName}", filter)
  End Function

  Public Function GetDedicationReport(calendar As String, month As String, Optional filter As Object = Nothing) As DedicationReport
    Return GetObject(Of DedicationReport)($"Projects/dedication/{calendar}/{month}", filter)
  End Function

  ''' <summary>
  ''' Event is bracketed because it is a Visual Basic keyword. Reads, updates and deletes address
  ''' one event by calendar and id.
  ''' </summary>
  Public Function GetEvent(calendar As String, id As String, Optional filter As Object = Nothing) As [Event]
    Return GetObject(Of [Event])($"Events/{calendar}/{id}", filter)
  End Function

  ''' <summary>
  ''' Insert omits the id segment and posts to "Events/{calendar}", while update and delete append
  ''' the id.
  ''' </summary>
  Public Function InsertEvent(calendar As String, obj As [Event]) As String
    Return Post(Of [Event])($"Events/{calendar}", obj)
  End Function

  Public Function UpdateEvent(calendar As String, id As String, obj As [Event]) As String
    Return Put(Of [Event])($"Events/{calendar}/{id}", obj)
  End Function

  Public Function DeleteEvent(calendar As String, id As String) As String
    Return Delete($"Events/{calendar}/{id}")
  End Function

  ''' <summary>
  ''' The one call here that uses GetObjectArray, returning a sequence of issues for a calendar
  ''' instead of a single object.
  ''' </summary>
  Public Function GetProjectIssues(calendar As String, Optional filter As Object = Nothing) As IEnumerable(Of Issue)
    Return GetObjectArray(Of Issue)($"Issues/{calendar}", filter)
  End Function

  Public Function GetIssue(calendar As String, issue As String, Optional filter As Object = Nothing) As Issue
    Return GetObject(Of Issue)($"Issues/{calendar}/{issue}", filter)
  End Function

  Public Function InsertIssue(calendar As String, obj As Issue) As String
    Return Post(Of Issue)($"Issues/{calendar}", obj)
  End Function

  Public Function UpdateIssue(calendar As String, issue As String, obj As Issue) As String
    Return Put(Of Issue)($"Issues/{calendar}/{issue}", obj)
  End Function

  Public Function DeleteIssue(calendar As String, issue As String) As String
    Return Delete($"Issues/{calendar}/{issue}")
  End Function

End Class

#Region "Project"

''' <summary>
''' Result of GetProjectByToken, pairing the token with the project's id and name.
''' </summary>
Public  Class ProjectByToken
  Public Property Token As String
  Public Property Id As String
  Public Property Name As String
End Class

  ''' <summary>
  ''' Per-date row with a count split into correct and error totals; PctCorrect is nullable, so a
  ''' row can hold counts with no percentage.
  ''' </summary>
  Public  Class ProjectData_LastYear
    Public Property [Date] As DateTime
    Public Property Count As Integer
    Public Property Correct As Integer
    Public Property [Error] As Integer
    Public Property PctCorrect As Decimal?
  End Class


  ''' <summary>
  ''' Returned by GetMonthlyReport and groups three views of one month: individual events, per-date
  ''' totals, and a single month total.
  ''' </summary>
  Public Class MonthlyReport
    Public Property Events As IEnumerable(Of MonthlyReport_Events)
    Public Property Dates As IEnumerable(Of MonthlyReport_Dates)
    Public Property Month As MonthlyReport_Month
  End Class

  Public Class MonthlyReport_Month
    Public Property EventMonth As String
    Public Property Count As Integer
    Public Property Correct As Integer
    Public Property [Error] As Integer
    Public Property PctCorrect As Decimal?
  End Class

  Public Class MonthlyReport_Dates
    Public Property EventDate As DateTime
    Public Property Count As Integer
    Public Property Correct As Integer
    Public Property [Error] As Integer
    Public Property PctCorrect As Decimal?
  End Class

  Public Class MonthlyReport_Events
    Public Property Id As String
    Public Property TimeZone As String
    Public Property Name As String
    ''' <summary>
    ''' Start, end and duration are all nullable, so an event row may carry none of its timing.
    ''' </summary>
    Public Property StartDate As DateTimeOffset?
    Public Property EndDate As DateTimeOffset?
    Public Property Status As String
    Public Property Duration As Decimal?
  End Class
Public Class ProjectInfo_Followers
  Public Property Follower As String
  Public Property Name As String
  Public Property UserRole As String
End Class

''' <summary>
''' Returned by GetDedicationReport, pairing per-date counts with the individual items behind them.
''' </summary>
Public Class DedicationReport
  Public Property Dates As IEnumerable(Of DedicationReport_Dates)
  Public Property Items As IEnumerable(Of DedicationReport_Items)
End Class

  Public Class DedicationReport_Items
    Public Property DedicationId As String
    ''' <summary>
    ''' Date is nullable here and in the per-date row, while DedicationCount is a plain integer that
    ''' defaults to zero.
    ''' </summary>
    Public Property [Date] As Date?
    Public Property Author As String
    Public Property DedicationType As String
    Public Property Message As String
    Public Property Repository As String
    Public Property DedicationCount As Integer
  End Class

  Public Class DedicationReport_Dates
    Public Property [Date] As Date?
    Public Property DedicationCount As Integer
  End Class

#End Region

#Region "Issues"
  ''' <summary>
  ''' Used both as a result and as the payload for InsertIssue and UpdateIssue.
  ''' </summary>
  Public Class Issue
    Public Property Key As String
    Public Property ProjectKey As String
    Public Property Source As String
    Public Property SourceKey As String
    Public Property IssueNumber As Integer?
    Public Property Title As String
    Public Property Description As String
    Public Property Url As String
    ''' <summary>
    ''' CreationDate is required, while ClosedDate is nullable and sits alongside the separate
    ''' IsOpen flag.
    ''' </summary>
    Public Property CreationDate As DateTimeOffset
    Public Property ClosedDate As DateTimeOffset?
    Public Property IsOpen As Boolean
    Public Property Author As String
  End Class
#End Region

End Namespace
