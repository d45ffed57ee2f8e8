' Captures an exception's message, type and full stack trace as plain settable properties
' implementing IError. This is the same interface that CronoWebException deserializes from a
' marked response. The parameterless constructor allows an empty instance to be filled in
' afterwards.
Imports Crono

Public Class ServerError
	Implements IError

	Public Property Message() As String Implements IError.Message
	Public Property StackTrace() As String Implements IError.StackTrace
	Public Property ExceptionType() As Type Implements IError.ExceptionType
	Public Sub New()
	End Sub

	'Servidor
	Public Sub New(ex As Exception)

		Message = ex.Message.RemoveWeirdChars
		ExceptionType = ex.GetType
		StackTrace = ex.FullStackTrace.RemoveWeirdChars
		If Not TypeOf ex Is CronoException Then
			StackTrace = ex.FullStackTrace.RemoveWeirdChars
		End If
	End Sub

End Class
