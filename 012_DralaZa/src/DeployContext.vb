Imports ValmeZo
Imports Sydadex.Sql

Public Class DeployContext

    ''' <summary>
    ''' Loads {git:SydadexETL}\deploy\&lt;ComputerName&gt;.enviroment. Throws with the path when
    ''' the file is missing. Each access reads the file again.
    ''' </summary>
    Public Shared ReadOnly Property Enviroment As DeployEnvironment
        Get

            Dim file = "{git:SydadexETL}\deploy".ToDirectoryInfo.Combine(Device.ComputerName & ".enviroment", FileExtensions.XML)

            If file.Exists = False Then Throw New SydadexException(String.Format(Language.Literals.TheEnvironmentFileDoesNotExists, file.FullName))

            Return file.SydadexXmlHeader(Of DeployEnvironment)()

        End Get
    End Property

End Class
