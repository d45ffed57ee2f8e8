' Builds log messages and routes each one to up to two outlets. When IsConsole is set, the console
' prints it and prints it again whenever its text changes. Under a WPF entry assembly or during
' tests, it is also stored in Messages and announced through NewLogMessage. The Write* helpers
' only choose a style. All but the two "important" ones pass through WriteMessage, which picks the
' message class.
Imports System.Text.Json
Imports Sydadex.Sql

Public Class Logger

    ''' <summary>
    ''' This is shared, so switching it affects every Logger instance at once.
    ''' </summary>
    Public Shared Property IsConsole As Boolean = False

    ''' <summary>
    ''' This is only filled when the WPF or testing condition in WriteLine holds. Console-only runs
    ''' leave it empty.
    ''' </summary>
    ReadOnly Property Messages As New List(Of LogMessage)

    Public Function WriteMessage(text As String, style As MessageStyle, Optional exception As Exception = Nothing, Optional timed As Boolean = False) As LogMessage

        Dim message As LogMessage

        If exception IsNot Nothing Then
            ' Any exception turns the message into an ErrorLogMessage, and the timed flag is then
            ' ignored. A Nothing text falls back to the exception's MessageWithCode, which is how
            ' WriteError(ex) gets its text.
            message = New ErrorLogMessage(If(text, exception.MessageWithCode), exception, style)
        Else
            message = New LogMessage(text, style, timed)
        End If
        WriteLine(message)

        Return message

    End Function

    ''' <summary>Runs the task inside a timed message with that text; the message ends when the task does and is returned (its text can be completed then).</summary>
    Public Function LogTask(task As Action, text As String) As LogMessage
        ' Dispose runs when the Using block is left, after Return and also if the task throws. So
        ' the returned message already has its EndDate, but only Finish would mark it Success.
        Using message = WriteMessage(text, MessageStyle.Informative, timed:=True)
            task.Invoke()
            Return message
        End Using
    End Function

    Public Sub WriteError(ex As Exception)

        WriteMessage(Nothing, MessageStyle.Error, ex)

    End Sub

    Public Sub WriteError(txt As String, ex As Exception)

        WriteMessage(txt, MessageStyle.Error, ex)

    End Sub


    Public Sub WriteError(txt As String)

        WriteMessage(txt, MessageStyle.Error)

    End Sub

    Public Sub WriteSuccess(txt As String)

        WriteMessage(txt, MessageStyle.Success)

    End Sub

    Public Sub WriteLine(text As String)

        WriteMessage(text, MessageStyle.Normal)

    End Sub

    Public Sub WriteWarning(text As String)

        WriteMessage(text, MessageStyle.Warning)

    End Sub

    Public Sub WriteImportantInfo(text As String)

        ' Important messages skip WriteMessage and go straight to the outlet routing, because
        ' IsImportant has to be set before anyone sees the message.
        Dim message = New LogMessage(text, MessageStyle.Normal) With
            {.IsImportant = True}
        WriteLine(message)

    End Sub

    Public Sub WriteImportantWarning(text As String)

        Dim message = New LogMessage(text, MessageStyle.Warning) With
            {.IsImportant = True}
        WriteLine(message)

    End Sub

    Public Sub WriteLine(message As LogMessage)

        If IsConsole Then
            ConsoleOutput.WriteLine(message)
            ' Each message has its own captured lastText. Changed events that only touch style or
            ' the end date are therefore not printed again. Only a real change of text reprints
            ' the line.
            Dim lastText = message.Text
            AddHandler message.Changed, Sub(m)
                                            Dim newText = m.Text
                                            If newText <> lastText Then
                                                lastText = newText
                                                ConsoleOutput.WriteLine(m)
                                            End If
                                        End Sub
        End If

        If EntryAssembly.IsWpf OrElse CurrentDomain.IsTesting Then
            ' The list is locked because messages can arrive from several threads. The event is
            ' raised after the lock is released.
            SyncLock Messages
                Messages.Add(message)
            End SyncLock
            RaiseNewMessage(message)
        End If

    End Sub

#Region "NewLogMessage event"


    Public Event NewLogMessage As NewLogMessageHandler

    Private Sub RaiseNewMessage(message As LogMessage)

        RaiseEvent NewLogMessage(message)

    End Sub


#End Region

End Class
