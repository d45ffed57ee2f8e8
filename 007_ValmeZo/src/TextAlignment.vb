''' <summary>
''' Lists horizontal text alignments, with Default declared first so it is the zero value.
''' </summary>
Public Enum TextAlignment
    [Default]
    Left
    Center
    Right
End Enum
