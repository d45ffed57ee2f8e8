''' <summary>
''' String is 0 and is the default scalar type.
''' </summary>
Public Enum ScalarDataType
    [String]
    Number
    [Boolean]
    [Date]
    ''' <summary>
    ''' Text is the String type.
    ''' </summary>
    Text = [String]
End Enum
