' Declares the shape of an event record for its implementers: a name, a start and an optional end,
' error state, its owning session and calendar, event codes and child events.
Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IEventEntity
    Property EventId As Integer
    Property Name As String
    Property StartDate As Date
    Property EndDate As Date?
    Property IsError As Boolean
    Property ErrorMessage As String
    Property Session As SessionEntity
    Property Calendar As CalendarEntity
    Property EventCode As String
    Property ParentEventCode As String
    Property EndDateLimit As Nullable(Of Date)
    ''' <summary>
    ''' Child events use this same interface, so events can nest within events.
    ''' </summary>
    Property Items As IEnumerable(Of IEventEntity)
    Property AttachmentUrl As String
    Property Description As String
    Property IsOpen As Boolean
    Function AllItems() As IEnumerable(Of IEventEntity)
End Interface
