''' <summary>
''' Output formats, from None (0) through Json, Xml and Dataset to two byte forms.
''' </summary>
Public Enum OutputFormats
    None
    Json
    Xml
    Dataset
    Bytes
    BytesOptimized
End Enum
