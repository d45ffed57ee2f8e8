''' <summary>
''' Function is a keyword, hence the brackets; it is member 0.
''' </summary>
Public Enum HelpType
    [Function]
    SydadexView
    Action
    ''' <summary>
    ''' Older names of the first two: crono functions and crono$ views.
    ''' </summary>
    CronoFunction = [Function]
    CronoView = SydadexView
End Enum
