''' <summary>
''' Event data carrying the exception raised by a database operation.
''' </summary>
Public Class DatabaseErrorEventArgs
	Inherits EventArgs

	Public Property Exception As Exception

	Public Sub New(ex As Exception)
		Exception = ex
	End Sub

End Class
