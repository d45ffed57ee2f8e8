' Records log messages through one private method. That method echoes each message in colour when
' the engine runs as a console, appends the plain text to an optional writer, and adds the message
' to an observable collection. The public overloads only choose a style: exceptions and error text
' become Error, and plain text becomes Informative. The engine context given at construction also
' supplies the query name of the last entry on its stack.
Imports Sydadex.Sql

Public Class CronoLogger

    Public ReadOnly Property Messages As Collections.ObjectModel.ObservableCollection(Of LogMessage) = New Collections.ObjectModel.ObservableCollection(Of LogMessage)

    Private ReadOnly _engine As EngineContext

    Public Sub New(engine As EngineContext)
        _engine = engine
    End Sub

    Public Property LogWriter As IO.TextWriter

    Public Sub WriteLine(ex As Exception)
        WriteLine(ex.Message, MessageStyle.Error)
    End Sub

    Public Sub WriteError(txt As String)
        WriteLine(txt, MessageStyle.Error)
    End Sub

    Public Sub WriteSuccess(txt As String)
        WriteLine(txt, MessageStyle.Success)
    End Sub

    Public Sub WriteLine(text As String)
        WriteLine(text, MessageStyle.Informative)
    End Sub

    Public Sub WriteLine(text As String, style As MessageStyle)
        WriteLine(New LogMessage(text, style))
    End Sub

    Private Sub WriteLine(message As LogMessage)

        If _engine.IsConsole Then
            WriteConsole(message)
        End If

        LogWriter?.WriteLine(message.Text)

        Messages.Add(message)

    End Sub

    Private Sub WriteConsole(message As LogMessage)

        ' The previous colour is saved and restored after the write so later console output keeps
        ' it. A style other than these three leaves the colour unchanged.
        Dim color As ConsoleColor = Console.ForegroundColor

        If message.Style = MessageStyle.Informative Then
            Console.ForegroundColor = ConsoleColor.White
        ElseIf message.Style = MessageStyle.Error Then
            Console.ForegroundColor = ConsoleColor.Red
        ElseIf message.Style = MessageStyle.Success Then
            Console.ForegroundColor = ConsoleColor.Green
        End If

        Console.WriteLine(message.Text)
        Console.ForegroundColor = color

    End Sub

    Public Sub WriteInTempFile(text As String, engine As EngineContext)

        Dim logFile = engine.ActualLogDirectory()

        If logFile IsNot Nothing Then
            Threading.Thread.Sleep(1000)
            logFile.Combine($"{Maths.CreateGuid(12)}.log").WriteText(text)
        End If

    End Sub

    Public ReadOnly Property QueryName As String
        Get
            ' Returns Nothing when the engine, its stack or the last entry is missing.
            Return _engine?.Stack?.LastOrDefault()?.QueryName
        End Get
    End Property

End Class
