Imports Sydadex.Sql

''' <summary>
''' Marks a configuration saved as a YAML file (MachineConfig, ProjectConfig).
''' </summary>
Public Interface IYamlConfig
End Interface
