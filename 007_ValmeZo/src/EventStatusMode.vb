''' <summary>
''' Event status modes: open, close, or close others on finish.
''' </summary>
Public Enum EventStatusMode
    Open = 0
    Close = 1
    CloseOthersOnFinish = 2
End Enum
