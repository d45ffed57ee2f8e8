''' <summary>
''' Function is a keyword, hence the brackets; it is member 0.
''' </summary>
Public Enum HelpType
    [Function]
    SydadexView
    Action
End Enum
