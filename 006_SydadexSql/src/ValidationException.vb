''' <summary>
''' Argument exception for validation failures, carrying only the given message.
''' </summary>
<Serializable>
Friend Class ValidationException
	Inherits ArgumentException

	Sub New(mensaje As String)
		MyBase.New(mensaje)
	End Sub

End Class
