' Keeps a process-wide, thread-safe log of session items in a ConcurrentBag, fed by the Add
' overloads and read back ordered by start time. Every member is Shared, so all callers share one
' log and one set of flags. UniqueNow hands out timestamps that differ from every other one it has
' issued, within a pruned window.
Imports System.Collections.Concurrent

Public MustInherit Class SessionInformation
    Implements IStatic

    Public Shared Property FullTrace As Boolean = False
    Private Shared ReadOnly Items As New ConcurrentBag(Of SessionInformationItem)
    Public Shared Property EnsureUniqueDateTimes As Boolean = True
    Public Shared Property LogStack As Boolean = False
    Private Shared DicDates As New ConcurrentHashSet(Of Date)
    Public Shared Function Add(Of T As SessionInformationItem)(item As T) As T
        Items.Add(item)
        Return item
    End Function
    Public Shared Function Add(text As String) As SessionInformationItem
        Return Add(New SessionInformationItem(text))
    End Function
    Public Shared Function Add(startTime As Date, text As String) As SessionInformationItem
        Dim item = Add(text)
        item.StartTime = startTime
        Return item
    End Function
    ''' <summary>
    ''' The item is added before the action runs, so readers can see it marked running meanwhile.
    ''' LogTime.Create is used only when FullTrace is on and LogTime is not already logging;
    ''' otherwise LogTime.Log is used. The item is stopped after the call.
    ''' </summary>
    Public Shared Function Add(text As String, action As Action) As SessionInformationItem
        Dim item = New SessionInformationItem(text)
        Add(item)
        item.IsRunning = True
        If FullTrace = True AndAlso LogTime.IsLogging = False Then
            item.LogItem = LogTime.Create(text, action)
        Else
            item.LogItem = LogTime.Log(text, action)
        End If
        item.Stop()
        Return item
    End Function
    Public Shared Sub Clear()
        Dim item As SessionInformationItem = Nothing
        ' Takes items one at a time until the bag reads empty, which also removes items added
        ' while the loop runs.
        Do Until Items.IsEmpty
            Items.TryTake(item)
        Loop
    End Sub
    Public Shared ReadOnly Property RootItems As List(Of SessionInformationItem)
        Get
            Dim bag = SessionInformation.Items
            ' Returns a new list each time: top-level items (no Parent) ordered by StartTime.
            Return bag.Where(Function(i) i.Parent Is Nothing).OrderBy(Function(i) i.StartTime).ToList
        End Get
    End Property
    Public Shared ReadOnly Property AllItems As IEnumerable(Of SessionInformationItem)
        Get
            Dim bag = SessionInformation.Items
            Return bag.OrderBy(Function(i) i.StartTime).ToList
        End Get
    End Property
    Public Shared Function UniqueNow() As Date
        Dim dt = Date.Now
        If EnsureUniqueDateTimes = False Then Return dt
        ' A time already issued fails TryAdd, so the method sleeps 1 ms and recurses until the
        ' clock gives a new value. Once more than 1000 times are held, every time earlier than the
        ' new one is dropped. For example, with 1001 entries only the new time and any later ones
        ' remain.
        If DicDates.TryAdd(dt) = True Then
            If DicDates.Count > 1000 Then
                For Each key In DicDates.Keys.ToList
                    If key < dt Then
                        DicDates.TryRemove(key)
                    End If
                Next
            End If
            Return dt
        End If
        System.Threading.Thread.Sleep(1)
        Return UniqueNow()
    End Function
    Public Shared ReadOnly Property ItemsDescriptions() As String
        Get
            ' Joins the descriptions of all items, in start-time order, one per line.
            Return AllItems.Select(Function(i) i.Description).JoinLines
        End Get
    End Property
End Class
