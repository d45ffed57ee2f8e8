' Wraps a download failure with an explicit message and its inner exception.
Imports System.Security

Public Class DownloadingException
	Inherits CronoException

	Sub New(message As String, ex As Exception)
		MyBase.New(message, ex)
	End Sub

End Class
