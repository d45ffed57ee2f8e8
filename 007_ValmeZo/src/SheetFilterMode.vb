''' <summary>
''' Global needs brackets because it is a Visual Basic keyword. It is 0, the default.
''' </summary>
Public Enum SheetFilterMode
    [Global]
    NotGlobal
End Enum
