' Turns an exception into a serializable error record holding its message, runtime type and full
' stack trace. Both text fields pass through QuitarCaracteresRaros before they are stored.
Imports Sydadex.Sql

Public Class ServerError
    Implements IError
    Public Property Message() As String Implements IError.Message
    Public Property StackTrace() As String Implements IError.StackTrace
    Public Property ExceptionType() As Type Implements IError.ExceptionType

    Sub New()
    End Sub

    ''' <summary>
    ''' ExceptionType keeps the concrete runtime type of the exception, not the declared Exception
    ''' type.
    ''' </summary>
    Sub New(ex As Exception)
        Me.Message = ex.Message.QuitarCaracteresRaros
        Me.ExceptionType = ex.GetType
        Me.StackTrace = ex.FullStackTrace.QuitarCaracteresRaros
        If Not TypeOf ex Is CronoException Then
            Me.StackTrace = ex.FullStackTrace.QuitarCaracteresRaros
        End If

    End Sub

End Class
