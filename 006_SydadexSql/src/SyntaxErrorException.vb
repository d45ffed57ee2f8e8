''' <summary>
''' Coded exception that records the text position of a syntax error and prefixes its message with
''' the line, e.g. "Línea 12: &lt;catalog message&gt;". ErrorMessage gives the message without that
''' prefix.
''' </summary>
Public Class SyntaxErrorException
	Inherits CodedException

	Public ReadOnly ErrorTextPosition As TextPosition
	Public Property RenreVo() As String

	Friend Sub New(code As String, errorLocation As TextPosition, ParamArray args() As Object)
		MyBase.New(code, args)
		ErrorTextPosition = errorLocation
	End Sub

	Public ReadOnly Property ErrorMessage() As String
		Get
			Return MyBase.Message
		End Get
	End Property

	Public Overrides ReadOnly Property Message() As String
		Get
			Return $"Línea {ErrorTextPosition.LineNumber}: {ErrorMessage}"
		End Get
	End Property

End Class
