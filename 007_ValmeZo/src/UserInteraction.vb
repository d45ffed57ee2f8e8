' Sends user-facing messages and yes/no questions to an IMessageBox that is created lazily. When
' no box exists, as happens while testing, non-informational messages throw a SydadexException,
' informational ones go to the trace under testing, and questions throw. The public Box,
' BoxWarning and BoxError overloads wrap text, exceptions and result objects into Message
' instances. The Question family reports True only for a Yes answer. TryHandlingErrorMessages runs
' a delegate and reports any exception through Box.
Imports System
Imports System.Diagnostics
Imports System.Linq.Expressions
Imports Sydadex.Sql

Public MustInherit Class UserInteraction
	Implements IStatic

	Private Shared _MessageBox As IMessageBox
	Friend Shared ReadOnly Property MessageBox As IMessageBox
		Get
			' The box is created on first use, but never while testing. If creation yields
			' Nothing, the next access tries again.
			If _MessageBox Is Nothing AndAlso Not CurrentDomain.IsTesting Then
				_MessageBox = DirectCast(GetType(IMessageBox).Create(Nothing), IMessageBox)
			End If
			Return _MessageBox
		End Get
	End Property

	Protected Sub New()
	End Sub

	''' <summary>
	''' Without a box, anything other than Info is raised as an exception carrying the text and the
	''' inner exception. Info is traced when testing and otherwise dropped.
	''' </summary>
	Friend Shared Sub Mensaje(ByVal msg As Message)
		If MessageBox Is Nothing Then
			If msg.MessageType <> MessageType.Info Then
				Throw New SydadexException(msg.glm, msg.Excepcion, False)
			ElseIf CurrentDomain.IsTesting Then
				Trace.WriteLine(msg.glm, msg.MessageType.ToString)
			End If
		Else
			MessageBox.Message(msg)
		End If
	End Sub

	''' <summary>
	''' Questions have no fallback, because an answer cannot be invented, so a missing box always
	''' throws.
	''' </summary>
	Private Shared Function Question(ByVal msg As Message) As QuestionResult
		If MessageBox Is Nothing Then
			Throw New SydadexException(Language.Literals.MessageOutputNotSet)
		Else
			Dim result = MessageBox.Question(msg)
			Return result
		End If
	End Function

	''' <summary>
	''' An informational message shown with its cancel option set. Only a Yes answer returns True.
	''' </summary>
	Public Shared Function BoxCancelable(ByVal msg As String) As Boolean
		Return Question(New Message(msg, MessageType.Info, True)) = QuestionResult.Yes
	End Function

	Public Shared Sub BoxWarning(ByVal msg As String)
		Mensaje(New Message(msg, MessageType.Warning))
	End Sub

	Public Shared Sub BoxError(ByVal msg As String)
		Mensaje(New Message(msg, MessageType.Error))
	End Sub

	Public Shared Sub BoxError(ByVal ex As Exception)
		Mensaje(New Message(ex))
	End Sub

	Public Shared Sub Box(ByVal msg As String)
		Mensaje(New Message(msg, MessageType.Info))
	End Sub

	Public Shared Sub Box(ByVal msg As String, ByVal info As String)
		Mensaje(New Message(msg, MessageType.Info) With {.AdditionalInformation = info})
	End Sub

	Public Shared Sub Box(ByVal msg As String, ByVal ex As Exception)
		Mensaje(New Message(msg, ex))
	End Sub

	Public Shared Sub Box(ByVal ex As Exception)
		Mensaje(New Message(ex))
	End Sub

	Public Shared Sub Box(ex As Exception, infoExtra As String)
		Mensaje(New Message(ex) With {.AdditionalInformation = infoExtra})
	End Sub

	''' <summary>
	''' Checks run in order: a valid result is shown as info; a message plus an exception shows
	''' both; a message alone shows an error; otherwise only the exception is shown.
	''' </summary>
	Public Shared Sub Box(ByVal isValidResult As RenreVoValidationResult)
		If isValidResult.IsValid Then
			Box(isValidResult.Message)
		ElseIf isValidResult.Exception IsNot Nothing AndAlso isValidResult.Message IsNot Nothing Then
			Box(isValidResult.Message, isValidResult.Exception)
		ElseIf isValidResult.Message IsNot Nothing Then
			BoxError(isValidResult.Message)
		Else
			Box(isValidResult.Exception)
		End If
	End Sub

	''' <summary>
	''' Only the Info, Alert and Error styles show anything. An Error with neither a message nor an
	''' exception shows nothing.
	''' </summary>
	Public Shared Sub Box(ByVal exeResult As ExecutionResult)
		If exeResult.Style = MessageStyle.Info Then
			Box(exeResult.Message)
		ElseIf exeResult.Style = MessageStyle.Alert Then
			BoxWarning(exeResult.Message)
		ElseIf exeResult.Style = MessageStyle.Error Then
			If exeResult.Exception IsNot Nothing AndAlso exeResult.Message IsNot Nothing Then
				Box(exeResult.Message, exeResult.Exception)
			ElseIf exeResult.Message IsNot Nothing Then
				BoxError(exeResult.Message)
			ElseIf exeResult.Exception IsNot Nothing Then
				Box(exeResult.Exception)
			End If
		End If
	End Sub

	Public Shared Sub Box(ByVal exeResult As JoinVerification)
		' A header built from the verification date and the duration rounded to 2 places. The
		' header is used unless an Info result has a message and no duration, in which case only
		' the message is shown.
		Dim start = String.Format(Language.Literals.JoinDateAndDurationOfVerificationParameters, exeResult.Date.ToLocalDateTimeString, exeResult.Duration?.RoundDouble(2))
		If exeResult.ResultType = MessageStyle.Info AndAlso exeResult.Message.IsNotNullOrEmpty AndAlso exeResult.Duration Is Nothing Then
			Box(exeResult.Message)
		ElseIf exeResult.ResultType = MessageStyle.Info Then
			Box(start)
		ElseIf exeResult.ResultType = MessageStyle.Alert Then
			' For Alert and Error, the message follows the header after a blank line.
			BoxWarning(start & vbCrLf & vbCrLf & exeResult.Message)
		ElseIf exeResult.ResultType = MessageStyle.Error Then
			BoxError(start & vbCrLf & vbCrLf & exeResult.Message)
		End If
	End Sub

	Public Shared Function Question(ByVal lines As IEnumerable(Of String)) As Boolean
		' Lines are separated by blank lines. For example, {"A","B"} becomes "A" & vbCrLf & vbCrLf
		' & "B".
		Return Question(String.Join(vbCrLf & vbCrLf, lines))
	End Function

	Public Shared Function Question(ByVal msg As String) As Boolean
		Return Question(New Message(msg, MessageType.Question)) = QuestionResult.Yes
	End Function

	Public Shared Function WarningQuestion(ByVal msg As String) As Boolean
		Return Question(New Message(msg, MessageType.WarningQuestion)) = QuestionResult.Yes
	End Function

	Public Shared Function WarningQuestion(ByVal msg As String, ByVal ex As Exception) As Boolean
		Return Question(New Message(msg, MessageType.WarningQuestion) With {.Excepcion = ex}) = QuestionResult.Yes
	End Function

	Public Shared Function PreguntaCancelable(ByVal msg As String, ByVal mostrarNo As Boolean) As Boolean
		' mostrarNo is passed on to the Message as its fourth argument. Only a Yes answer returns
		' True.
		Return Question(New Message(msg, MessageType.Question, True, mostrarNo)) = QuestionResult.Yes
	End Function

	''' <summary>
	''' Returns the raw QuestionResult, so callers can tell apart answers other than Yes.
	''' </summary>
	Public Shared Function PreguntaCancelable(ByVal msg As String) As QuestionResult
		Return Question(New Message(msg, MessageType.Question, True))
	End Function

	''' <summary>
	''' On failure the exception is shown and the default of T is returned, for example 0 for
	''' Integer or Nothing for a reference type.
	''' </summary>
	Public Shared Function TryHandlingErrorMessages(Of T)(ByVal f As Func(Of T)) As T
		Try
			Return f.Invoke
		Catch ex As Exception
			Box(ex)
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Returns True when the action completes and False after showing its exception.
	''' </summary>
	Public Shared Function TryHandlingErrorMessages(ByVal action As Action) As Boolean
		Try
			action.Invoke
			Return True
		Catch ex As Exception
			Box(ex)
			Return False
		End Try
	End Function
End Class
