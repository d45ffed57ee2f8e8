''' <summary>
''' Query exception for grammar errors, built from an explicit message and an optional inner
''' exception.
''' </summary>
<Serializable>
Public Class GrammarException
	Inherits QueryException

	Public Sub New(message As String)
		MyBase.New(message)
	End Sub

	Public Sub New(message As String, innerException As Exception)
		MyBase.New(message, innerException)
	End Sub


End Class
