''' <summary>
''' Base for provider clients, each turning a whole thread into the next message asynchronously.
''' </summary>
Public MustInherit Class ChatClient
    Public MustOverride Function GetResponseAsync(thread As ChatThread) As Task(Of ChatMessage)
End Class
