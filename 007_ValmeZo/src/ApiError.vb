' Builds a JSON error object from an exception, nesting one ApiError per inner exception so the
' whole chain of causes is kept. Only the outermost level gets the HTTP status and stack text.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<JsonNamingCamelCasePolicy>
Public Class ApiError
    Public Property Type As String
    <JsonIgnore(Condition:=JsonIgnoreCondition.WhenWritingNull)>
    Public ReadOnly Property StatusCode As String
    Public ReadOnly Property Code As String
    Public ReadOnly Property Message As String
    <JsonIgnore(Condition:=JsonIgnoreCondition.WhenWritingNull)>
    Public ReadOnly Property InnerError As ApiError
    <JsonIgnore(Condition:=JsonIgnoreCondition.WhenWritingNull)>
    Public Property StackTrace As String

    ''' <summary>
    ''' Public entry point: the private constructor fills type, message and code for every level,
    ''' and then only this top level adds the status and the full message text.
    ''' </summary>
    Public Sub New(ex As Exception)
        Me.New(ex, Nothing)

        _StatusCode = ex.HttpStatusCode().NumberAndText
        Me.StackTrace = ex.FullMessage
        If CurrentDomain.IsTesting Then
            ' Under testing, the stack text is shortened to ten characters plus "...".
            Me.StackTrace = Me.StackTrace.Left(10) & "..."
        End If
    End Sub

    Private Sub New(ex As Exception, parentError As ApiError)
        Type = "error"
        _Message = ex.Message
        _Code = ex.ExceptionName

        If ex.InnerException IsNot Nothing Then
            _InnerError = New ApiError(ex.InnerException, Me)
        End If
    End Sub

End Class
