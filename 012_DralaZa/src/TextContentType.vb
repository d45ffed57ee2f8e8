''' <summary>
''' Integer-coded text format: None 0, Plain 1, HTML 2, Markdown 3.
''' </summary>
Public Enum TextContentType As Integer
    None = 0
    Plain = 1
    HTML = 2
    Markdown = 3
End Enum
