''' <summary>
''' Records timed entries of a session as a tree: each new item takes as parent the latest-started
''' running item on the same thread, and children are found by scanning SessionInformation.AllItems.
''' An item starts at SessionInformation.UniqueNow and ends when Stop sets EndTime and clears
''' IsRunning. Subclasses label file reads, file writes and downloads with a description built from
''' the file or address.
''' </summary>
Public Class SessionInformationItem

  Public Property Description As String
  Public Property Exception As Exception
  Public Property LogItem As LogTime

  ''' <summary>
  ''' Captured at construction, so it names the thread that created the item, not the one reading
  ''' it.
  ''' </summary>
  Public ReadOnly Property ThreadId As Integer = Threading.Thread.CurrentThread.ManagedThreadId

  Public Property IsRunning As Boolean

  Public Property StartTime As DateTime = SessionInformation.UniqueNow
  Public Property EndTime As Nullable(Of DateTime)

  Public Property StackTrace As String

  Public Property Parent As SessionInformationItem

  Public ReadOnly Property Items As List(Of SessionInformationItem)
    Get
      ' Children are recomputed on every read by scanning all items, then ordered by start time.
      Return SessionInformation.AllItems _
        .Where(Function(i) i.Parent Is Me) _
        .OrderBy(Function(i) i.StartTime) _
        .ToList
    End Get
  End Property

  Public ReadOnly Property Level As Integer
    Get
      ' Level counts ancestors: a root is 0, its child 1, a grandchild 2.
      If Parent Is Nothing Then
        Return 0
      Else
        Return Parent.Level + 1
      End If
    End Get
  End Property

  Public Sub New
    ' The stack trace is captured only when SessionInformation.LogStack is on.
    If SessionInformation.LogStack Then
      StackTrace = Environment.StackTrace
    End If
    ' Example: if items A and B are running on this thread and B started later, the new item's
    ' parent is B; with none running, the item is a root.
    Parent = SessionInformation.AllItems _
      .Where(Function(i) i.IsRunning AndAlso i.ThreadId = ThreadId) _
      .OrderByDescending(Function(i) i.StartTime) _
      .FirstOrDefault
  End Sub

  Public Sub New(text As String)
    Me.New
    Me.Description = text
  End Sub

  Public Sub [Stop]()
    Me.EndTime = Date.Now
    Me.IsRunning = False
  End Sub

  Public ReadOnly Property Duration As TimeSpan
    Get
      ' An item not yet stopped reports zero duration rather than time elapsed so far.
      If Me.EndTime Is Nothing Then
        Return TimeSpan.Zero
      Else
        Return Me.EndTime.Value.Subtract(Me.StartTime)
      End If
    End Get
  End Property

  Public ReadOnly Property LogCategories As List(Of LogGroup)
    Get
      ' A missing LogItem yields an empty list instead of Nothing.
      Return (Me.LogItem?.LogCategories).EmptyIfNull.ToList
    End Get
  End Property

End Class

Public Class FileReadedInformation
  Inherits SessionInformationItem

  Public ReadOnly Property File As IO.FileInfo

  Public Sub New(fi As IO.FileInfo)
    Me.File = fi
    Me.Description = $"Fichero leído: {fi.ToString}"
  End Sub

End Class

Public Class FileWritedInformation
  Inherits SessionInformationItem

  Public ReadOnly Property File As IO.FileInfo

  Public Sub New(fi As IO.FileInfo)
    Me.File = fi
    Me.Description = $"Fichero escrito: {fi.ToString}"
  End Sub

End Class

Public Class UriDownloadedInformation
  Inherits SessionInformationItem

  Public ReadOnly Property Uri As Uri

  Public Sub New(uri As Uri)
    Me.Uri = uri
    Me.Description = $"Descarga: {uri.ToString}"
  End Sub

End Class
