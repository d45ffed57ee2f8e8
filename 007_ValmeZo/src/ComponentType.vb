''' <summary>
''' Component kinds: Server takes value 0; Knockout, value 1, is marked obsolete.
''' </summary>
Public Enum ComponentType : Server : <Obsolete> Knockout = 1 : End Enum
