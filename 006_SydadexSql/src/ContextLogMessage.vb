''' <summary>
''' Holds one log entry: its start time from SessionInformation.UniqueNow, its text (the exception's
''' message when text is Nothing), its style and an optional exception. Finish marks the entry
''' successful, optionally replaces the text and then records the end time through Dispose. EndDate
''' is set only once, so repeated Finish or Dispose calls keep the first end time.
''' </summary>
Friend Class ContextLogMessage : Implements ILogMessage


    Public Property [Date] As Date Implements ILogMessage.Date

    Public Property Text As String Implements ILogMessage.Text

    Public Property Style As MessageStyle Implements ILogMessage.Style

    Public ReadOnly Property Exception As Exception Implements ILogMessage.Exception

    Public ReadOnly Property IsTimed As Boolean Implements ILogMessage.IsTimed

    Public ReadOnly Property EndDate As Date? Implements ILogMessage.EndDate

    Public Sub New(text As String, style As MessageStyle, exception As Exception, timed As Boolean)
        Me.Date = SessionInformation.UniqueNow
        Me.Text = If(text, If(exception Is Nothing, Nothing, exception.Message))
        Me.Style = style
        Me._Exception = exception
        Me._IsTimed = timed
    End Sub

    Public Sub Finish(Optional text As String = Nothing) Implements ILogMessage.Finish
        If text IsNot Nothing Then Me.Text = text
        Me.Style = MessageStyle.Success
        Me.Dispose()
    End Sub

    Public Sub Dispose() Implements ILogMessage.Dispose
        If Me._EndDate Is Nothing Then Me._EndDate = Date.Now
    End Sub

End Class
