''' <summary>
''' Records a tree of timed tasks on one thread. A shared root is held only while Create runs its
''' action, and Create throws if a root already exists. Inside that action, Log finds the deepest
''' running entry through CurrentLog, adds a child under it and runs the task. Without a root it
''' just runs the task. Each entry has two stopwatches: one for the whole span, and one for its own
''' time, which pauses while a child runs and resumes when that child stops. Items walks the tree
''' parent first. This feeds the CSV rows, where ";" is removed from names and positions are written
''' as paths like "1.2.1", and the category summaries.
''' </summary>
Public Class LogTime
    Public Property StartTime As Date
    Public Property EndTime As Date?

    Private Shared RootLog As LogTime

    Private Thread As Threading.Thread
    ''' <summary>Indica si el proceso está siendo loggeado</summary>
    Public Shared ReadOnly Property IsLogging As Boolean
        Get
            Return RootLog IsNot Nothing
        End Get
    End Property
    ''' <summary>Loggea la tarea pasada por parámetro</summary>
    Public Shared Function Create(name As String, action As Action) As LogTime
        Dim RootLog = Create(action)
        RootLog.Name = name
        Return RootLog
    End Function
    ''' <summary>Loggea la tarea pasada por parámetro</summary>
    Public Shared Function Create(action As Action) As LogTime
        If IsLogging Then Throw New CronoException("Ya existe un log en ejecución")
        Dim newLog = New LogTime()
        Try
            RootLog = newLog
            action.Invoke()
        Finally
            newLog.Stop()
            RootLog = Nothing
        End Try
        Return newLog
    End Function
    ''' <summary>Loggea la tarea pasada por parámetro como entrada de un registro de Log</summary>
    Public Shared Function Log(Of T)(name As String, action As Func(Of T)) As T
        Dim myLogTime = RootLog?.Add
        If myLogTime Is Nothing Then Return action.Invoke
        myLogTime.Name = name
        myLogTime.StartTime = Date.Now
        Try
            Return action.Invoke
        Finally
            myLogTime.Stop()
            myLogTime.EndTime = Date.Now
        End Try
    End Function
    ''' <summary>Loggea la tarea pasada por parámetro como entrada de un registro de Log</summary>
    Public Shared Function Log(name As String, action As Action) As LogTime
        Dim myLogTime = RootLog?.Add
        If myLogTime Is Nothing Then
            action.Invoke()
        Else
            myLogTime.Name = name
            myLogTime.StartTime = Date.Now
            Try
                action.Invoke()
            Finally
                myLogTime.Stop()
                myLogTime.EndTime = Date.Now
            End Try
        End If
        Return myLogTime
    End Function

    Private Sub New()
        Name = "Log"
        Thread = Threading.Thread.CurrentThread
        TotalStopwatch.Start()
        Stopwatch.Start()
    End Sub

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value.Replace(";", " ")
        End Set
    End Property

    Public Readonly Parent As LogTime
    Private ReadOnly Stopwatch As New Stopwatch
    Private ReadOnly  TotalStopwatch As New Stopwatch
    Private ReadOnly MyItems As New List(Of LogTime)

    Private Sub New(parent As LogTime)
        TotalStopwatch.Start()
        Me.Parent = parent
    End Sub

    Private ReadOnly Property CurrentLog As LogTime
        Get
            If Parent Is Nothing AndAlso Thread IsNot Threading.Thread.CurrentThread Then Return Nothing
            If IsCurrentLog Then Return Me
            Return MyItems.Last.CurrentLog
        End Get
    End Property

    Private ReadOnly Property IsCurrentLog As Boolean
        Get
            Return Stopwatch.IsRunning
        End Get
    End Property

    Private Function Add() As LogTime
        Dim current = CurrentLog
        If current Is Me Then
            Dim item = New LogTime(Me)
            MyItems.Add(item)
            item.Stopwatch.Start()
            Stopwatch.Stop()
            Return item
        End If
        Return current?.Add()
    End Function

    Public Sub [Stop]()
        If Not IsCurrentLog Then Return
        Stopwatch.Stop()
        TotalStopwatch.Stop()
        Parent?.Stopwatch.Start()
    End Sub

    Public Function Csv() As String
        Return Csv(True)
    End Function

    Public Function CsvWithoutTimes() As String
        Return Csv(False)
    End Function

    Private Function Csv(includeTimes As Boolean) As String
        Dim result = New Text.StringBuilder
        result.AppendLine("Index;Position;Name;Category;Detail;Milliseconds;TotalMilissecons")
        Dim Index = 1
        For Each Item In Items()
            result.AppendLine(String.Join(";", New Object() {Index, Item.Position, Item.Name, Item.Category, Item.Detail,
                                                If(includeTimes, CObj(Item.Duration.TotalMilliseconds), String.Empty),
                                                If(includeTimes, CObj(Item.TotalDuration.TotalMilliseconds), String.Empty)}))
            Index = Index + 1
        Next
        Return result.ToString
    End Function

    ''' <summary>Tiempo utilizado para ejecutar la tarea loggeada</summary>
    Public ReadOnly Property Duration As TimeSpan
        Get
            Return Stopwatch.Elapsed
        End Get
    End Property

    ''' <summary>Tiempo total necesitado para ejecutar la tarea, incluso los tiempos de lograr las subtareas</summary>
    Public ReadOnly Property TotalDuration As TimeSpan
        Get
            Return TotalStopwatch.Elapsed
        End Get
    End Property

    ''' <summary>Segundos requeridos para ejecutar la tarea loggeada</summary>
    Public ReadOnly Property TotalSeconds As Integer
        Get
            Return CInt(TotalDuration.TotalSeconds)
        End Get
    End Property

    Private Function Position() As String
        If Parent Is Nothing Then Return "1"
        Dim Number = Parent.MyItems.IndexOf(Me) + 1
        Return $"{Parent.Position}.{Number}"
    End Function

    Private Function IsDetailed() As Boolean
        Return Name.Contains("(") AndAlso Name.Right(1) = ")"
    End Function

    Public Function Detail() As String
        If Not IsDetailed() Then Return String.Empty
        Return Name.CutLeft("("c).CutRight(")"c)
    End Function

    Public Function Category() As String
        If Not IsDetailed() Then Return Name
        Return Name.CutRight("("c).Trim
    End Function

    Public Sub WriteInTemp(name As String)
        Dim dir = Directories.TempDirectory.CombineDirectory("CRONO")
        dir.CreateIfNotExists
        dir.Combine(name).WriteText(Me.Csv)
    End Sub

    Public Function CsvCategoryResume() As String
        Return LogCategories _
            .OrderByDescending(Function(d) d.Duration) _
            .Select(Function(d) $"{ d.Name };{ d.Duration.Round(1) };{ d.Count }") _
            .JoinLines
    End Function

    Public ReadOnly Property LogCategories As List(Of LogGroup)
        Get
            Return Items _
                .GroupBy(Function(logItem) logItem.Category, Function(Category, s) New With {Category, .Categories = s}) _
                .Select(Function(a) New With {a, .cat = New LogGroup(a.Categories)}) _
                .OrderByDescending(Function(c) c.cat.Duration) _
                .Select(Function(c) c.cat) _
                .ToList
        End Get
    End Property

    Public Iterator Function Items() As IEnumerable(Of LogTime)
        Yield Me
        For Each item In MyItems
            For Each subitem In item.Items
                Yield subitem
            Next
        Next
    End Function

End Class
