''' <summary>
''' Operating system platform, with Unknown as the zero value.
''' </summary>
Public Enum OsPlatforms
    Unknown
    Windows
    Linux
    OSX
End Enum
