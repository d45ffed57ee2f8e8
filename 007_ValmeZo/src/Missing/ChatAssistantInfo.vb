''' <summary>
''' What a chat assistant shows of itself in the assistants list, and how a thread with it starts.
''' </summary>
Public Interface ChatAssistantInfo
    Inherits BaseGuid
    Property Name As String
    Property Description As String
    Function CreateThread() As ChatThread
End Interface
