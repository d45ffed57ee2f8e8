''' <summary>
''' Mail fields addressable by name, including preprocessing code and a condition.
''' </summary>
Public Enum MailProperties
    [Subject]
    From
    Cc
    Bcc
    [To]
    ReplyTo
    Attachments
    PreprocessCode
    Condition
End Enum
