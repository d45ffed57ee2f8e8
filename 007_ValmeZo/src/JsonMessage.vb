''' <summary>
''' Carries one message string; the parameterless constructor leaves Message unset.
''' </summary>
Public Class JsonMessage
    Public Property Message As String
    Public Sub New()
    End Sub
    Public Sub New(msg As String)
        Message = msg
    End Sub
End Class
