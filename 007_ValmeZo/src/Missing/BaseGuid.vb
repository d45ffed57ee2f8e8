''' <summary>
''' An item known by its Guid (a chat assistant in the assistants list).
''' </summary>
Public Interface BaseGuid
    Property Guid As String
End Interface
