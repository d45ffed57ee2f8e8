' Defines LogMessage, a timed or untimed log line whose Text and Style setters, Finish and Dispose
' raise Changed so that outlets can refresh. The subclasses change where values come from.
' ErrorLogMessage carries an exception. ContentLogMessage attaches typed content.
' StartsSqlExecutionLogMessage and ActionLogMessage derive the end date, style and text live from
' a SQL request or an EngineAction.
Imports System.Text.Json
Imports Sydadex.Sql

Public Class LogMessage
    Implements ILogMessage

    Property [Date] As Date Implements ILogMessage.Date

    ''' <summary>
    ''' The setter raises Changed. Logger's console outlet listens to this to reprint the line.
    ''' </summary>
    Public Overridable Property Text As String Implements ILogMessage.Text
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
            RaiseChanged()
        End Set
    End Property
    ''' <summary>
    ''' The constructor writes the backing fields directly, so creating a message never raises
    ''' Changed.
    ''' </summary>
    Dim _Text As String

    Overridable Property Style As MessageStyle Implements ILogMessage.Style
        Get
            Return _Style
        End Get
        Set(value As MessageStyle)
            _Style = value
            RaiseChanged()
        End Set
    End Property
    Dim _Style As MessageStyle

    ''' <summary>
    ''' This is a plain auto-property, and changing it raises no Changed event.
    ''' </summary>
    Public Property IsImportant As Boolean = False

    Overridable ReadOnly Property IsTimed As Boolean Implements ILogMessage.IsTimed
        Get
            Return _IsTimed
        End Get
    End Property
    Dim _IsTimed As Boolean

    ''' <summary>Nothing here; ErrorLogMessage gives the exception it was made with.</summary>
    Overridable ReadOnly Property Exception As Exception Implements ILogMessage.Exception

    ''' <summary>
    ''' The value stays Nothing while the message is running. Finish or Dispose set it, and the
    ''' first time it is set wins.
    ''' </summary>
    Overridable ReadOnly Property EndDate As Date? Implements ILogMessage.EndDate
        Get
            Return _EndDate
        End Get
    End Property
    Dim _EndDate As Date?

    Sub New(text As String, style As MessageStyle, Optional timed As Boolean = False)
        [Date] = SessionInformation.UniqueNow()
        _Text = text
        _Style = style
        _IsTimed = timed
    End Sub

    ''' <summary>
    ''' Finish always forces the Success style and raises Changed, even when called again. A Nothing
    ''' text keeps the current text.
    ''' </summary>
    Public Sub Finish(Optional text As String = Nothing) Implements ILogMessage.Finish

        If Not _EndDate.HasValue Then
            _EndDate = DateTime.Now
        End If
        _Style = MessageStyle.Success
        If text IsNot Nothing Then _Text = text
        RaiseChanged()

    End Sub

    ''' <summary>
    ''' Ends the message without touching style. Changed fires only if it had not ended yet.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        ' Being guarded by the end date makes a second Dispose, for example after Finish, a no-op.
        If Not _EndDate.HasValue Then
            _EndDate = DateTime.Now
            RaiseChanged()
        End If

    End Sub

    Public Event Changed(message As LogMessage)
    Private Sub RaiseChanged()
        RaiseEvent Changed(Me)
    End Sub

End Class

Public Class ErrorLogMessage
    Inherits LogMessage

    Sub New(text As String, ex As Exception, Optional style As MessageStyle = MessageStyle.Error)
        ' Error messages are always created untimed, with no end date until Finish or Dispose is
        ' called.
        MyBase.New(text, style)
        _Exception = ex
    End Sub

    Overrides ReadOnly Property Exception As Exception
        Get
            Return _Exception
        End Get
    End Property
    Dim _Exception As Exception

End Class

Public Class ContentLogMessage
    Inherits LogMessage

    Sub New(text As String)
        ' New content messages start as plain text. The JSON constructor then replaces this with
        ' the element's serialised text and the Json type.
        MyBase.New(text, 0)
        Me.ContentType = MimeType.Text
    End Sub

    Sub New(text As String, json As JsonElement)
        Me.New(text)
        SetContent(json.ToString(), MimeType.Json)
    End Sub

    Public Property Source As FileLocation

    Public Property Content As String

    Public Property ContentType As MimeType

    Public Sub SetContent(content As String, type As MimeType)
        Me.Content = content
        Me.ContentType = type
    End Sub

End Class

Public Class StartsSqlExecutionLogMessage
    Inherits LogMessage

    Sub New(req As SqlExecutionRequest)
        MyBase.New(GetText(req), MessageStyle.Normal, True)
        _Request = req
    End Sub

    ReadOnly Property Request As SqlExecutionRequest
        Get
            Return _Request
        End Get
    End Property
    Private ReadOnly _Request As SqlExecutionRequest

    Public Overrides ReadOnly Property EndDate As Date?
        Get
            ' The end date comes only from the request. Finish and Dispose set the base field, but
            ' that field is not read here.
            Return Request.EndDate
        End Get
    End Property

    Public Overrides Property Style As MessageStyle
        Get
            Dim currentStyle As MessageStyle
            ' Precedence runs error first, then finished, then the stored style. A request with an
            ' exception shows Error even after Finish has stored Success.
            If Request.Exception IsNot Nothing Then
                currentStyle = MessageStyle.Error
            ElseIf EndDate IsNot Nothing Then
                currentStyle = MessageStyle.Success
            Else
                currentStyle = MyBase.Style
            End If
            Return currentStyle
        End Get
        Set(value As MessageStyle)
            MyBase.Style = value
        End Set
    End Property

    Private Shared Function GetText(req As SqlExecutionRequest) As String
        ' A request of a RenreVoExecutionRequest (DataExecutionHandler) has no owning ExecutionAction: its name then.
        Dim siglas = If(req.RenreVoRequest IsNot Nothing, req.RenreVoRequest.Name, req.RenreVo?.Name)
        Dim exec = If(req.IsNonquery, Language.Literals.SqlAction, Language.Literals.SqlQuery)
        ' Without a name, the text is just the action or query literal. With a name it becomes
        ' "literal: name".
        Return If(siglas Is Nothing, exec, $"{exec}: {siglas}")
    End Function

    Public Overrides Property Text As String
        Get
            ' The suffix is computed on each read. Once RecordsAffected is known, for example 3,
            ' the text ends with the formatted literal for 3 in parentheses.
            If Request.RecordsAffected.HasValue Then
                Return $"{MyBase.Text} ({String.Format(Language.Literals.ParameterRecordsAffected, Request.RecordsAffected)})"
            Else
                Return MyBase.Text
            End If
        End Get
        Set(value As String)
            MyBase.Text = value
        End Set
    End Property
End Class

Public Class ActionLogMessage

    Inherits LogMessage

    Private ReadOnly Action As EngineAction

    Public Overrides ReadOnly Property EndDate As Date?
        Get
            Return Action.EndExecutionDate
        End Get
    End Property

    Sub New(action As EngineAction)
        MyBase.New(action.ActionDescription, MessageStyle.Normal, True)
        Me.Action = action
        ' The base constructor stamped a unique now; this replaces it with the action's start
        ' time, or the current time if the action has none.
        Me.Date = action?.StartExecutionDate.IfIsNull(DateTime.Now)
    End Sub

    Public Overrides Property Style As MessageStyle
        Get
            ' Style and Text are always read from the action. Their setters discard the value and
            ' raise no Changed.
            Return Action.Style
        End Get
        Set(value As MessageStyle)
        End Set
    End Property
    Public Overrides Property Text As String
        Get
            Return Action.ShortDescription
        End Get
        Set(value As String)
        End Set
    End Property

End Class
