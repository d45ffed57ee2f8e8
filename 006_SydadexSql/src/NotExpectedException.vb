''' <summary>
''' Carries only a message and is never tied to a catalog code.
''' </summary>
Public Class NotExpectedException
	Inherits CronoException

	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(message As String)
		MyBase.New(message)
	End Sub

	'--- Framework class --- 

	'''<summary>
	''' <br>If the evaluation of <paramref name="Value"/> is true, throw a NotExpectedException</br>, 
	''' otherwise do nothing.
	''' <br>
	''' If the test is actually an assert, not an explicit check, consider using
	''' Assert instead. 
	'''</br>
	'''</summary>
	Public Shared Sub ThrowIf(value As Boolean, Optional message As String = "Problema imprevisto.")
		' Throws when value is True. Assert below inverts this and throws when value is False.
		If value Then Throw New NotExpectedException(message)
	End Sub

	Public Shared Sub Assert(value As Boolean, Optional message As String = "Problema imprevisto.")
		ThrowIf(Not value, message)
	End Sub

	''' <summary>
	''' For a non-nullable value type T, value Is Nothing is never true. AssertIsNull then
	''' always throws and AssertIsNotNull never does.
	''' </summary>
	Public Shared Sub AssertIsNull(Of T)(value As T, Optional message As String = "Problema imprevisto.")
		Assert(value Is Nothing, message)
	End Sub

	Public Shared Sub AssertIsNotNull(Of T)(value As T, Optional message As String = "Problema imprevisto.")
		Assert(value IsNot Nothing, message)
	End Sub

	''' <summary>
	''' Unlike the asserts, raises NullReferenceException naming the argument rather than
	''' NotExpectedException.
	''' </summary>
	Public Shared Sub AssertNotNullReference(Of T)(value As T, argumentName As String)
		If value Is Nothing Then
			Throw New System.NullReferenceException($"El argumento no puede ser nulo: {argumentName}")
		End If
	End Sub

End Class
