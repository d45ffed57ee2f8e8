' Writes a config to a file as the header text of a YamlDictionary built from it.
Imports Sydadex.Sql
Public Module ExtensionesDeYaml

    <Runtime.CompilerServices.Extension()>
    Public Sub Save(config As IYamlConfig, file As IO.FileInfo)
        Dim yamlConfig As New YamlDictionary(config)
        file.WriteText(yamlConfig.HeaderWithMarks)
    End Sub

End Module
