' Turns query rows into events and posts them as JSON to a fixed endpoint, enqueueing the payload
' when the post throws. Invoke settles the connection, builds a CreateEventRequest through Request
' and GetEvents, then serializes and posts it. CreateEventRequest can also cut its event tree one
' level at a time until its JSON fits a size limit.
Imports Sydadex.Sql
Imports System.Net.Http

<SerializationPriority(SerializationPriorities.High)>
Friend Class CreateEventRequest
  Implements ICreateEventRequest

  Public Property SecretKey As String Implements ICreateEventRequest.SecretKey
  Public Property ParentEventCode As String Implements ICreateEventRequest.ParentEventCode
  Public Property Events As IEnumerable(Of INorterenEvent) Implements ICreateEventRequest.Events
  Public Property ForceUpdate As Boolean Implements ICreateEventRequest.ForceUpdate
  Public Property Delete As Boolean Implements ICreateEventRequest.Delete
  Public Property StatusMode As EventStatusMode Implements ICreateEventRequest.StatusMode

  Public Sub ReduceSize()
    ' Each pass removes the deepest level, so the loop ends once the JSON is at most 200000
    ' characters. If it is still too long when no events remain, TrimLastLevel throws.
    Do While Me.JsonSerialize.Length > 200000
      TrimLastLevel()
    Loop
  End Sub

  Public Sub TrimLastLevel()
    ' With three levels, TrimEvents(…, 2) clears Items of the second-level events, leaving two
    ' levels. Any other resulting count raises NotExpectedException.
    Dim levels = LevelsCount()
    TrimEvents(Me.Events, levels - 1)
    If LevelsCount() <> levels - 1 Then Throw New NotExpectedException
  End Sub

  Private Sub TrimEvents(events As IEnumerable(Of INorterenEvent), levels As Integer)
    For Each eventItem In events.EmptyIfNull
      ' At depth 1 the children are cleared; otherwise the call descends one level.
      If levels <= 1 Then
        eventItem.Items = Nothing
      Else
        TrimEvents(eventItem.Items, levels - 1)
      End If
    Next
  End Sub

  Public Function LevelsCount() As Integer
    Return LevelsCount(Me.Events)
  End Function

  Private Function LevelsCount(events As IEnumerable(Of INorterenEvent)) As Integer
    ' Depth is 0 for a null or empty list, otherwise one more than the deepest child list. A top
    ' level holding only leaves gives 1.
    Return If(events.IsNullOrEmpty, 0, 1 + events.Select(Function(i) LevelsCount(i.Items)).Max)
  End Function

End Class


<SDL("PUBLISH NORTEREN"), Category("Ejecución")>
Public Class PublishNorterenAction
  Inherits EngineAction

  Public Property SecretKey As String
  Public Overloads Property Connection As IDataSource
  Public Property Data As ISydadexConsulta

  Public Property StatusMode As EventStatusMode = EventStatusMode.CloseOthersOnFinish

  Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)
    ' Falls back to the engine's connection only when none was set.
    Connection = Connection.IfIsNull(engine.Connection)
    Dim url = Uris.ApiNorterenUri
    ' Serialized once, so the same text is both posted and, on failure, enqueued.
    Dim request = Me.Request.JsonSerialize

    logger.WriteLine($"Posting into {url} ({request.Length}) bytes")
    Try
      url.HttpPost(request)
      logger.WriteLine("Posted")
    Catch ex As Exception
      logger.WriteLine(ex.Message)
      ' Any exception leads to enqueuing the request instead of propagating.
      CalendarQueue.EnsureEnqueue(request)
      logger.WriteLine("Enqued")
    End Try

  End Sub

  Friend Function Request() As CreateEventRequest
    Return New CreateEventRequest With {.SecretKey = SecretKey, .Events = GetEvents(), .StatusMode = StatusMode}
  End Function

  ''' <summary>
  ''' Lazy iterator: the query runs only when the sequence is enumerated. Each row becomes one
  ''' top-level event with no Items set.
  ''' </summary>
  Friend Iterator Function GetEvents() As IEnumerable(Of INorterenEvent)
    'Lista de eventos potencialmente padres (con hijos o no)
    For Each row As DataRow In Data.Execute(Connection).Rows
      Yield New NorterenEvent With
        {.EventCode = row.GetValueIfExistsColumn(Of String)("EventCode"),
         .Name = row.GetValueIfExistsColumn(Of String)("Name"),
         .StartDate = row.GetValueIfExistsColumn(Of Date)("StartDate"),
         .EndDate = row.GetValueIfExistsColumn(Of Date?)("EndDate"),
         .IsError = row.GetValueIfExistsColumn(Of Boolean)("IsError"),
         .ErrorMessage = row.GetValueIfExistsColumn(Of String)("ErrorMessage")}
    Next
  End Function

End Class
