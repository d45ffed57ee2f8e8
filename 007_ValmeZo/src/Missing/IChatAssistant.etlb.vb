''' <summary>
''' An assistant shows itself in the assistants list by its name and description (ChatAssistantInfo's, which
''' ChatAssistant implements with this interface).
''' </summary>
Partial Public Interface IChatAssistant
    Inherits ChatAssistantInfo
End Interface
