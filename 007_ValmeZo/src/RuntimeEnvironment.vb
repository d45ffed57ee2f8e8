''' <summary>
''' Runtime environment, with Production as 0 and so the default value.
''' </summary>
Public Enum RuntimeEnvironment
    Production
    Test
    Development
End Enum
