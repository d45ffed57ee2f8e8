''' <summary>
''' Style of a message. Declaration order gives the underlying values 0 to 3. Reordering the members changes any stored
''' or compared numbers. Moved down from ValmeZo (its icons: ValmeZo ExtensionesDeMessageStyle.Image).
''' </summary>
Public Enum MessageStyle
    Informative
    Success
    [Error]
    Warning
    ''' <summary>
    ''' Names the callers give to the four styles above.
    ''' </summary>
    Info = Informative
    Information = Informative
    Normal = Informative
    Default_ = Informative
    Correcto = Success
    Correct = Success
    Ok = Success
    Feliz = Success
    Colored_Success = Success
    Alert = Warning
    Important = Warning
    Oops = [Error]
    Failure = [Error]
    Danger = [Error]
    Colored_Error = [Error]
    ConsoleError = [Error]
    ErrorStyle = [Error]
    ErrorMessage = [Error]
    Error_Message = [Error]
    ErrorOrException = [Error]
    SuccessStyle = Success
    CorrectOperation = Success
    Valid = Success
    Notice = Informative
    Exclamation = Warning
End Enum
