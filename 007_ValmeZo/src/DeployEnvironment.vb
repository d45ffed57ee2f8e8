' Holds the paths of the build and packaging tools for one machine, filled from its environment
' file.
Imports System.IO
Imports Sydadex.Sql

<SDL("DEPLOY ENVIRONMENT")>
Public Class DeployEnvironment

    Public Property Msbuild As FileInfo
    Public Property VsTest As FileInfo
    Public Property CorFlags As FileInfo
    Public Property Signtool As FileInfo
    Public Property WixCandle As FileInfo
    Public Property WixLight As FileInfo
    Public Property Nuget As FileInfo
    Public Property Squirrel As FileInfo
    Public Property NugetConfig As FileInfo
    ''' <summary>
    ''' Dotnet and Npm are computed rather than read from the file: dotnet is taken under Program
    ''' Files, and npm comes from a fixed path.
    ''' </summary>
    Public ReadOnly Property Dotnet As FileInfo
        Get
            Return Directories.ProgramFiles.Combine("dotnet/dotnet.exe")
        End Get
    End Property

    Public ReadOnly Property Npm As FileInfo
        Get
            Return "C:\Program Files\nodejs\npm.cmd".ToFileInfo
        End Get
    End Property
End Class
