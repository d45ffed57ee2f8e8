' Turns a failed HTTP response into an exception. It keeps the response, a status text and, when
' the server marks the response, a deserialized server error. The message is fixed once in the
' constructor and never recomputed.
Imports System.Net.Http

Public Class CronoWebException
	Inherits CronoException

	Private _ServerError As IError
	Public Property ServerError() As IError
		Get
			Return _ServerError
		End Get
		Set(value As IError)
			_ServerError = value
		End Set
	End Property

	Private _StatusCode As String
	Public Property StatusCode() As String
		Get
			Return _StatusCode
		End Get
		Set(value As String)
			_StatusCode = value
		End Set
	End Property

	Private _Response As HttpResponseMessage
	Public Property Response() As HttpResponseMessage
		Get
			Return _Response
		End Get
		Set(value As HttpResponseMessage)
			_Response = value
		End Set
	End Property

	Public Sub New(response As HttpResponseMessage)
		Me.Response = response
		' Combines the numeric and named status, e.g. a 404 response gives "Error 404: NotFound".
		Me.StatusCode = $"Error {CInt(response.StatusCode)}: {response.StatusCode.ToString}"
		' Blocks until the body is read; the body is read whether or not the marker header is
		' present.
		Dim strError As String = response.Content.ReadAsStringAsync.Result
		If response.Headers.Contains("X-CronoWebException") Then
			Me.ServerError = strError.TryCronoDeserialize(Of IError)
		End If
		' Falls back from the server error's message, to the body text, to the status text.
		_Message = IfIsNull(IfIsNull(ServerError?.Message, strError.NullIfEmpty), StatusCode)
	End Sub

	Private ReadOnly _Message As String

	Public Overrides ReadOnly Property Message() As String
		Get
			Return _Message
		End Get
	End Property

End Class
