''' <summary>
''' Procedure (0) or function (1); Function is bracketed because it is a keyword.
''' </summary>
Public Enum RoutineTypes
    Procedure
    [Function]
End Enum
