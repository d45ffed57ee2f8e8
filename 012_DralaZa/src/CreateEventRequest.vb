' Carries a tree of events, where each event's Items holds its children. ReduceSize prunes whole
' depth levels until the JSON form fits. LevelsCount measures depth, and TrimEvents cuts the tree
' at a given depth.
Imports Sydadex.Sql

<Sql.SerializationPriority(Sql.SerializationPriorities.Lowest)>
<Obsolete>
Public Class CreateEventRequest
    Implements ICreateEventRequest

    Public Property SecretKey As String Implements ICreateEventRequest.SecretKey
    Public Property ParentEventCode As String Implements ICreateEventRequest.ParentEventCode
    Public Property Events As IEnumerable(Of Common.INorterenEvent) Implements ICreateEventRequest.Events
    Public Property ForceUpdate As Boolean Implements ICreateEventRequest.ForceUpdate
    Public Property Delete As Boolean Implements ICreateEventRequest.Delete

    Public Sub ReduceSize()
        ' Each pass removes the deepest level. If no levels remain and the text is still over
        ' 200000 characters, TrimLastLevel throws.
        While JsonSydadexSerialize(Me).Length > 200000
            TrimLastLevel()
        End While
    End Sub

    Public Sub TrimLastLevel()
        Dim original = LevelsCount()
        ' Example: with depth 3, levels 2 keeps the top events and their children, and clears the
        ' children's Items.
        TrimEvents(Events, original - 1)
        ' With depth 0, the trim changes nothing, so 0 never equals -1 and this throws.
        If LevelsCount() <> original - 1 Then Throw New NotExpectedException
    End Sub

    Private Sub TrimEvents(events As IEnumerable(Of Common.INorterenEvent), levels As Integer)
        For Each ev In events.EmptyIfNull
            ' At the last kept level, children are dropped by nulling Items.
            If levels <= 1 Then
                ev.Items = Nothing
            Else
                TrimEvents(ev.Items, levels - 1)
            End If
        Next
    End Sub

    Public Function LevelsCount() As Integer
        Return LevelsCount(Events)
    End Function

    Private Function LevelsCount(events As IEnumerable(Of Common.INorterenEvent)) As Integer
        ' A null or empty list counts as 0, so events whose Items are all empty give depth 1.
        If events.IsNullOrEmpty Then
            Return 0
        Else
            Return 1 + (From i In events
                        Select LevelsCount(i.Items)).Max
        End If
    End Function

End Class

<Sql.SDL("CREATE EVENT REQUEST")>
<[Obsolete]>
Public Interface ICreateEventRequest
    Property SecretKey As String
    Property ParentEventCode As String
    Property Events As IEnumerable(Of Common.INorterenEvent)
    Property ForceUpdate As Boolean
    Property Delete As Boolean

End Interface
