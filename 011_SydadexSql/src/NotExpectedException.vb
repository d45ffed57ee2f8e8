''' <summary>
''' General SydadexException for unexpected states, created with or without a message.
''' </summary>
Public Class NotExpectedException
    Inherits SydadexException

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

End Class
