''' <summary>
''' Query validation error carrying an explicit message and an optional inner exception.
''' </summary>
<Serializable>
Public Class QueryException
	'---------------------------------
	'Validación de la consulta
	Inherits CronoException

	Public Sub New(message As String, Optional innerException As Exception = Nothing)
		MyBase.New(message, innerException)
	End Sub

End Class
