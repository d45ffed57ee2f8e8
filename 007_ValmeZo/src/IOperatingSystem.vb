''' <summary>
''' Host system information and compatibility, plus SCSS-to-CSS conversion and committing a
''' project's log file.
''' </summary>
Public Interface IOperatingSystem

    ReadOnly Property FullName As String
    ReadOnly Property NetFrameworkVersion As String
    ReadOnly Property IsCompatible As Boolean
    ReadOnly Property SystemInfo As String

    Function ToCSS(scss As String) As String
    Sub CommitLog(project As ProjectConfig, log As LogYamlFile)

End Interface
