Public Class CronoException
	Inherits Exception

	Public Property ShowInnerExceptionMessage() As Boolean

	''' <summary>Código estructurado (p.ej. "CSQL0201").</summary>
	Public Property Code() As String

	''' <summary>
	''' Metadatos del catálogo para <see cref="Code"/>, o <c>Nothing</c> si no
	''' está registrado. Se consulta en caliente contra el catálogo cargado.
	''' </summary>
	Public ReadOnly Property ErrorInfo() As ErrorInfo
		Get
			' Looked up on every read, so the language follows CurrentUICulture at that
			' moment. Returns Nothing when Code is unset or not registered.
			Return ErrorCatalog.GetInfo(Code)
		End Get
	End Property

	''' <summary>
	''' Set only by the constructors that take a message. When it is Nothing, Message falls back
	''' to the catalog summary.
	''' </summary>
	Private ReadOnly ExplicitMessage As String

	Public Sub New()
		MyBase.New
	End Sub

	''' <summary>
	''' Constructor de compatibilidad / uso ad-hoc.
	''' </summary>
	Public Sub New(message As String)
		MyBase.New(message)
		Me.ExplicitMessage = message
	End Sub

	''' <summary>
	''' Creates the exception with an explicit message and an inner exception.
	''' </summary>
	''' <param name="showInnerExceptionMessage">The message from the inner exception is shown at the end of the message.</param>
	Sub New(message As String, innerException As Exception, Optional showInnerExceptionMessage As Boolean = False)
		MyBase.New(message, innerException)
		Me.ExplicitMessage = message
		' The flag stays False when there is no inner exception, whatever the caller passed.
		Me.ShowInnerExceptionMessage = innerException IsNot Nothing And showInnerExceptionMessage
	End Sub

	Sub New(innerException As Exception, Optional showInnerExceptionMessage As Boolean = False)
		' Passes a Nothing message. Message then uses the catalog when Code is registered, and
		' the framework's default text otherwise.
		Me.New(Nothing, innerException, showInnerExceptionMessage)
	End Sub


	Public Overrides ReadOnly Property Message() As String
		Get
			' An explicit message wins over the catalog, even when Code is set.
			If ExplicitMessage Is Nothing AndAlso ErrorInfo IsNot Nothing Then
				Return ErrorInfo.Summary
			Else
				Return MyBase.Message
			End If
		End Get
	End Property

	Public Overridable ReadOnly Property AdditionalInfo() As String
		Get
			Return Nothing
		End Get
	End Property

End Class
