' Reads two machine-level settings from a YAML file, by default Files.Machine, and writes them
' back. After writing, it asks Config to reload so the rest of the program sees the new values.
Imports ValmeZo.Language

Public Class MachineConfig
    Implements IYamlConfig

    Public Property UseMachineConfiguration As Boolean

    Public Property ConfigurationDirectory As IO.DirectoryInfo

    ReadOnly File As IO.FileInfo

    Sub New()
        Me.New(Files.Machine)
    End Sub

    Friend Sub New(file As IO.FileInfo)
        Me.File = file
        Dim dict = New YamlDictionary(file)
        ' Missing keys fall back to False and to Nothing, so a file without them reads as machine
        ' configuration being off.
        UseMachineConfiguration = dict.GetValue("UseMachineConfiguration", False)
        ConfigurationDirectory = dict.GetValue("ConfigurationDirectory", CType(Nothing, IO.DirectoryInfo))
    End Sub

    Public Sub Save()
        Dim dict = New YamlDictionary(File)
        dict.AddYamlValue("UseMachineConfiguration", UseMachineConfiguration)
        dict.AddYamlValue("ConfigurationDirectory", ConfigurationDirectory)
        File.WriteYaml(dict, Nothing)
        ' The reload comes after WriteYaml, so it picks up the values just saved.
        Config.Reload()
    End Sub

End Class
