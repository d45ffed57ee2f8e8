' Turns engine actions into trees of event objects and records session activity in batches.
' EventEntity and NorterenEvent each copy an EngineAction's text, code, timing and error fields
' and recurse into its called actions, so one action yields a whole tree. EventEntity can also
' rebuild its children from its Calendar by matching ParentEventCode. SessionEntity keeps one
' shared current session, created on first use with an InitSession action. SessionActionEntity
' objects reach that session through Done, wait in a pending set, and are handed to CalendarQueue
' as a date-ordered SessionActionEntitiesList once a size, age or close-session condition is met.
Option Strict Off
Option Explicit On

Imports Sydadex.Sql
Imports System.Collections.Concurrent

#Region "EventEntity"
Public class EventEntity
    Inherits Entity
    Implements IEventEntity

    Public Sub New()
        ' Every new event starts open, including those built from actions, since that constructor
        ' chains here.
        Me.IsOpen = true
    End Sub

    Public Sub New(action As EngineAction)
        Me.New()
        Me.Name = action.Text
        Me.EventCode = action.EventCode
        Me.StartDate = action.StartExecutionDate
        Me.EndDate = action.EndExecutionDate
        Me.IsError = action.IsError
        Me.ErrorMessage = action.ExceptionMessage

        ' Each called action becomes a child through this same constructor, so the whole call tree
        ' is copied depth first; ParentEventCode is not set on the children here.
        Me.Items = action.CalledActions.EmptyIfNull.Select(Function(a) New EventEntity(a)).ToList
    End Sub

    Public Property EventId As Integer Implements IEventEntity.EventId

    Public Property Name As String Implements IEventEntity.Name

    Public Property StartDate As Date Implements IEventEntity.StartDate

    Public Property EndDate As Date? Implements IEventEntity.EndDate
    Public Property IsError As Boolean Implements IEventEntity.IsError
    Public Property ErrorMessage As String Implements IEventEntity.ErrorMessage
    Public Property Session As SessionEntity Implements IEventEntity.Session
    Public Property Calendar As CalendarEntity Implements IEventEntity.Calendar


    Public Property EventCode As String Implements IEventEntity.EventCode
    Public Property ParentEventCode As String Implements IEventEntity.ParentEventCode
    Private _LimitEndDate As Nullable(Of Date)

    Public Property EndDateLimit() As Nullable(Of Date) Implements IEventEntity.EndDateLimit
        Get
            ' The stored limit is only visible while the event has no EndDate. For example, with
            ' EndDate empty and a limit of 10:00, reads give 10:00; once EndDate is set, reads
            ' give Nothing while the stored value stays.
            If EndDate.IsNull Then Return _LimitEndDate
            Return Nothing
        End Get
        Set(ByVal value As Nullable(Of Date))
            _LimitEndDate = value
        End Set
    End Property

    Public Sub ReadSubItems()
        ' Without an EventCode there is no key to look up children, so Items becomes empty and the
        ' recursion stops here.
        If EventCode Is Nothing Then Me.Items = {} : Return
        ' Single quotes are doubled so a code such as O'Neil stays inside the literal as
        ' ParentEventCode='O''Neil'. The Where re-checks the match on the returned items. Calendar
        ' must be set before this call.
        Me.Items = Calendar.ChildrenEvents(String.Format("ParentEventCode='{0}'", EventCode.Replace("'", "''"))).Where(Function(item) item.ParentEventCode = EventCode).ToList
        ' Each child must convert to EventEntity for this loop, and recursion continues until
        ' events with no children.
        For Each item As EventEntity In Me.Items
            item.ReadSubItems()
        Next
    End Sub

    Public Property Items As IEnumerable(Of IEventEntity) Implements IEventEntity.Items
    Public Property AttachmentUrl As String Implements IEventEntity.AttachmentUrl
    Public Property Description As String Implements IEventEntity.Description
    Public Property IsOpen As Boolean Implements IEventEntity.IsOpen

    Public Function AllItems() As IEnumerable(Of IEventEntity) Implements IEventEntity.AllItems
        ' Flattens the tree by following each child's Items; the lambda takes EventEntity, so
        ' every item must be one.
        Return Items.AllRecursive(Function(i As EventEntity) i.Items)
    End Function

End Class
#End Region

#Region "NorterenEvent"
Public class NorterenEvent
    Implements INorterenEvent

    Public Sub New()
        Me.IsOpen = true
    End Sub
    Public Sub New(action As EngineAction)
        Me.New()
        Me.Name = action.Text
        Me.EventCode = action.EventCode
        Me.StartDate = action.StartExecutionDate
        Me.EndDate = action.EndExecutionDate
        Me.IsError = action.IsError
        Me.ErrorMessage = action.ExceptionMessage

        ' This matches the EventEntity constructor, building the same tree of NorterenEvent
        ' objects.
        Me.Items = action.CalledActions.EmptyIfNull.Select(Function(a) New NorterenEvent(a)).ToList
    End Sub

    Public Property EventId As Integer Implements INorterenEvent.EventId
    Public Property EventCode As String Implements INorterenEvent.EventCode
    Public Property ParentEventCode As String Implements INorterenEvent.ParentEventCode
    Public Property Url As Uri Implements INorterenEvent.Url

    Public Property Name As String Implements INorterenEvent.Name
    Public Property Description As String Implements INorterenEvent.Description
    Public Property StartDate As Date Implements INorterenEvent.StartDate
    Public Property EndDate As Date? Implements INorterenEvent.EndDate
    ''' <summary>
    ''' Unlike EventEntity, this limit is a plain stored value and does not depend on EndDate.
    ''' </summary>
    Public Property EndDateLimit As Date? Implements INorterenEvent.EndDateLimit
    Public Property IsError As Boolean Implements INorterenEvent.IsError
    Public Property ErrorMessage As String Implements INorterenEvent.ErrorMessage
    Public Property Tags As IEnumerable(Of String) Implements INorterenEvent.Tags
    Public Property Items As IEnumerable(Of INorterenEvent) Implements INorterenEvent.Items
    Public Property AttachmentUrl As String Implements INorterenEvent.AttachmentUrl
    Public Property IsOpen As Boolean Implements INorterenEvent.IsOpen
    Public Property SettingsUrl As Uri Implements INorterenEvent.SettingsUrl
    Public Property CalendarName As String Implements INorterenEvent.CalendarName
    Public Property CalendarKey As String Implements INorterenEvent.CalendarKey

End Class
#End Region

#Region "SessionActionEntitiesList"
''' <summary>
''' Batch payload built by SessionEntity: the session once, plus its buffered actions.
''' </summary>
<SDL("SESSION ACTIONS LIST")>
Public Class SessionActionEntitiesList
    Public Property Session As SessionEntity
    Public Property Actions As IEnumerable(Of SessionActionEntity)
End Class
#End Region

#Region "SessionEntity"
Public Class SessionEntity
    Inherits Entity
    Implements ISessionEntity
    Private Shared _Current As SessionEntity

    ''' <summary>
    ''' The first call creates the shared session and logs InitSession through AddAction; later
    ''' calls return the same instance.
    ''' </summary>
    Public Shared Function Current() As SessionEntity
        If _Current Is Nothing Then
            _Current = New SessionEntity With {.SessionGuid = Maths.SessionGuid, .CreationDate = Date.Now, .ApplicationVersion = EntryAssembly.VersionDisplayString, .ApplicationName = EntryAssembly.Product.DescriptionAttribute, .UserDevice = UserDeviceEntity.Current, .Licence = TalteTix.Licence}
            _Current.AddAction(new SessionActionEntity(SessionActionType.InitSession))
        End If
        Return _Current
    End Function
    Public Property SessionGuid As String Implements ISessionEntity.SessionGuid
    Public Property CreationDate As Date Implements ISessionEntity.CreationDate
    Public Property ApplicationName As String Implements ISessionEntity.ApplicationName
    Public Property ApplicationVersion As String Implements ISessionEntity.ApplicationVersion
    Public Property UserDevice As UserDeviceEntity Implements ISessionEntity.UserDevice
    Public Property Licence As Licence


    ''' <summary>
    ''' Only the keys are read; the value is always 1. Adding the same action instance twice is
    ''' ignored by TryAdd.
    ''' </summary>
    Private PendingActions As New ConcurrentDictionary(Of SessionActionEntity, Integer)
    Private LastActionsEnqued As Date = Date.Now
    Public Sub AddAction(ByVal action As SessionActionEntity)
        ' The session is dropped from each action because the batch carries it once through
        ' SessionActionEntitiesList.
        action.Session = Nothing
        PendingActions.TryAdd(action, 1)
        ' Flushes when more than 50 actions are pending (the 51st triggers it), when more than 600
        ' seconds have passed since the last flush, or on CloseSession.
        If PendingActions.Count > 50 Or LastActionsEnqued.SecondsElapsed(2) > 600 Or action.SessionActionType = SessionActionType.CloseSession Then
            EnqueuePendingActions()
        End If
    End Sub
    Private Sub EnqueuePendingActions()
        Dim SessionActionEntitiesList As New SessionActionEntitiesList With {.Session = Me}
        With SessionActionEntitiesList
            ' ToList copies the keys sorted by Date before the Clear below, so the enqueued batch
            ' keeps its actions.
            .Actions = PendingActions.Keys.OrderBy(Function(e) e.Date).ToList
            CalendarQueue.TryEnqueue(SessionActionEntitiesList)
        End With
        ' Clearing and restamping restart both the count and the 600-second window.
        PendingActions.Clear()
        LastActionsEnqued = Date.Now
    End Sub

End Class
#End Region

#Region "SessionActionEntity"
Public Class SessionActionEntity
    Inherits Entity
    Implements ISessionActionEntity

    Public Sub New()
        ' The construction time is used for ordering in batches and as the start of
        ' SecondsDuration.
        Me.Date = Date.Now
    End Sub
    Public Sub New(actionType As SessionActionType, Optional message As String = Nothing)
        Me.New
        Me.SessionActionType = actionType
        Me.Message = message
    End Sub
    Public Property ActionId As Integer Implements ISessionActionEntity.ActionId
    Public Property Session As SessionEntity Implements ISessionActionEntity.Session
    Public Property SessionActionType As SessionActionType Implements ISessionActionEntity.SessionActionType
    Public Property [Date] As Date Implements ISessionActionEntity.Date
    Public Property SecondsDuration As Int32? Implements ISessionActionEntity.SecondsDuration
    Public Property Message As String Implements ISessionActionEntity.Message

    Public Sub Done()
        ' Uses the shared session, creating it first if none exists yet.
        SessionEntity.Current.AddAction(Me)
    End Sub
    Public Sub SetDurationAndDone()
        ' The duration is counted from construction; CInt rounds to the nearest whole second, so
        ' 12.6 elapsed gives 13.
        SecondsDuration = CInt(Me.Date.SecondsElapsed(2))
        Done()
    End Sub

End Class
#End Region
