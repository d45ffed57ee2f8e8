' Per-machine deployment settings, loaded by DeployContext from the machine's environment file:
' tool executables, the NuGet config, the test-results folder and the deployment database.
Imports Sydadex.Sql
Imports System.IO

<SDL("DEPLOY ENVIRONMENT")> Public Class DeployEnvironment

    Property Msbuild As FileInfo
    Property VsTest As FileInfo
    Property CorFlags As FileInfo
    Property Signtool As FileInfo
    Property WixCandle As FileInfo
    Property WixLight As FileInfo
    Property Nuget As FileInfo

    Property Squirrel As FileInfo

    Property NugetConfig As FileInfo

    Property TestResultsDirectory As DirectoryInfo
    Property DeployDatabase As IDataSource

    ''' <summary>
    ''' Dotnet and Npm are computed on each read rather than loaded: dotnet under Program Files, npm
    ''' at a fixed path.
    ''' </summary>
    ReadOnly Property Dotnet As FileInfo
        Get

            Return Directories.ProgramFiles.Combine("dotnet/dotnet.exe")

        End Get
    End Property

    ReadOnly Property Npm As FileInfo
        Get

            Return "C:\Program Files\nodejs\npm.cmd".ToFileInfo

        End Get
    End Property

End Class
