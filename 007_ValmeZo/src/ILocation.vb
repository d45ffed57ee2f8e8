Public Interface ILocation

    Function Exists() As Boolean
    Sub Delete()
    ''' <summary>
    ''' This returns IDirectoryLocation, which inherits ILocation, so callers can keep walking
    ''' upward.
    ''' </summary>
    Function ParentDirectory() As IDirectoryLocation

End Interface
