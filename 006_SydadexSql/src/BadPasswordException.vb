''' <summary>
''' Coded exception fixed to code CSQL0300, passing no template arguments.
''' </summary>
Public Class BadPasswordException
	Inherits CodedException

	Sub New()
		MyBase.New("CSQL0300")
	End Sub

End Class
