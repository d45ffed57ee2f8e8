''' <summary>
''' Text content format: None (0), Plain, HTML or Markdown.
''' </summary>
<Serializable> Public Enum TextContentType
    None
    Plain
    HTML
    Markdown
End Enum
