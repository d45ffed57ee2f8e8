''' <summary>
''' Parser error with an explicit message, constructible only inside this assembly.
''' </summary>
<Serializable>
Public Class ParserException
	Inherits CronoException
	Friend Sub New(msg As String)
		MyBase.New(msg)
	End Sub
End Class
