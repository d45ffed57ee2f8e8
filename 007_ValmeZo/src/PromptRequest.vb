''' <summary>
''' Prompt for a thread; ProcessResponse defaults to True.
''' </summary>
Public Class PromptRequest
    Public Property ThreadId As String
    Public Property Prompt As String
    Public Property ProcessResponse As Boolean = True
End Class
