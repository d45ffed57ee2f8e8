''' <summary>
''' Message kinds: info, error, warning and two question variants.
''' </summary>
Public Enum MessageType
    Info
    [Error]
    Warning
    Question
    WarningQuestion
End Enum
