Public Interface ILocation

    ''' <summary>
    ''' The text that locates it (a path or an address), by which it is compared and shown.
    ''' </summary>
    ReadOnly Property Localizator As String

    Function Exists() As Boolean
    Sub Delete()
    ''' <summary>
    ''' This returns IDirectoryLocation, which inherits ILocation, so callers can keep walking
    ''' upward.
    ''' </summary>
    Function ParentDirectory() As IDirectoryLocation

End Interface
