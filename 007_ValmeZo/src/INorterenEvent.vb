' Declares the shape of an event record, mapped by its SDL attribute to EVENT, along with the
' kinds of session action.
Imports Sydadex.Sql

<SDL("EVENT")>
Public Interface INorterenEvent
    <DontSerializeDefaultValue, DefaultValue(0)> Property EventId As Integer
    Property EventCode As String
    Property ParentEventCode As String
    Property Url As Uri
    Property SettingsUrl As Uri
    Property CalendarName As String
    Property CalendarKey As String
    Property Name As String
    <MaxLength> Property Description As String
    <MaxLength(200)> Property AttachmentUrl As String
    Property StartDate As Date
    ''' <summary>
    ''' EndDate and EndDateLimit are nullable, so an event can lack either one.
    ''' </summary>
    Property EndDate As Date?
    Property EndDateLimit As Date?
    Property IsError As Boolean
    Property IsOpen As Boolean
    Property ErrorMessage As String
    Property Tags As IEnumerable(Of String)
    ''' <summary>
    ''' Nests child events of the same type, forming a tree of events.
    ''' </summary>
    Property Items As IEnumerable(Of INorterenEvent)
End Interface

Public Enum SessionActionType
    InitSession
    OpenDocument
    ExecuteQuery
    CloseSession
End Enum
