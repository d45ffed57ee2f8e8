''' <summary>
''' Holds an exception as a plain IError record: its message, its full stack trace with
''' RemoveWeirdChars applied, and its runtime type. The empty constructor leaves every property to
''' be set one by one.
''' </summary>
Public Class ServerError
    Implements IError

    Public Property Message As String Implements IError.Message
    Public Property StackTrace As String Implements IError.StackTrace
    Public Property ExceptionType As Type Implements IError.ExceptionType

    Public Sub New()
    End Sub

    Public Sub New(ex As Exception)
        Me.Message = ex.Message.RemoveWeirdChars
        Me.ExceptionType = ex.GetType
        Me.StackTrace = ex.FullStackTrace().RemoveWeirdChars

        If TypeOf ex IsNot SydadexException Then
            Me.StackTrace = ex.FullStackTrace().RemoveWeirdChars
        End If
    End Sub

End Class
