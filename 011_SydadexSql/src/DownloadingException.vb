''' <summary>
''' Wraps a download failure, keeping the given message and the causing exception.
''' </summary>
Public Class DownloadingException
    Inherits SydadexException

    Public Sub New(message As String, ex As Exception)
        MyBase.New(message, ex)
    End Sub

End Class
