' Loads machine settings from a YAML file when constructed. Save writes the current values back
' and then reloads the global configuration. Missing keys default to False or Nothing.
Imports Sydadex.Sql

Public Class MachineConfiguration
    Implements IMachineConfiguration
    Public Property UseMachineConfiguration As Boolean Implements IMachineConfiguration.UseMachineConfiguration
    Public Property ConfigurationDirectory As IO.DirectoryInfo Implements IMachineConfiguration.ConfigurationDirectory
    Sub New()
        With New YamlDictionary(File)
            UseMachineConfiguration = .GetValue(Of Boolean)(NameOf(UseMachineConfiguration), False)
            ConfigurationDirectory = .GetValue(Of IO.DirectoryInfo)(NameOf(ConfigurationDirectory), Nothing)
            ComputerAlias = .GetValue(Of String)(NameOf(ComputerAlias), Nothing)
        End With
    End Sub
    Public Property ComputerAlias As String Implements IMachineConfiguration.ComputerAlias
        Get
            ' When no alias is stored, the device's computer name is returned instead.
            Return _ComputerAlias.IfIsNull(Device.ComputerName)
        End Get
        Set(value As String)
            _ComputerAlias = value
        End Set
    End Property
    Dim _ComputerAlias As String
    Public Sub Save()
        Dim yaml As New YamlDictionary(File)
        yaml.AddYamlValue(NameOf(UseMachineConfiguration), UseMachineConfiguration)
        yaml.AddYamlValue(NameOf(ConfigurationDirectory), ConfigurationDirectory)
        ' Writes the value from the getter, so a fallback computer name is saved as the alias.
        yaml.AddYamlValue(NameOf(ComputerAlias), ComputerAlias)
        File.WriteYaml(yaml, Nothing)
        ' Reload happens only after the file has been written.
        Config.Reload()
    End Sub
    ''' <summary>
    ''' A field initializer runs before the constructor body, so New can already read this file.
    ''' </summary>
    ReadOnly File As IO.FileInfo = Files.Machine
End Class
