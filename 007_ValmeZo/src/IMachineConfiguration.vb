''' <summary>
''' Describes per-machine settings: whether they apply, their directory and the computer alias.
''' </summary>
Public Interface IMachineConfiguration
    Property UseMachineConfiguration As Boolean
    Property ConfigurationDirectory As IO.DirectoryInfo
    Property ComputerAlias As String
End Interface
