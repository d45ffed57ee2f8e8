' Locates the deploy directory and deserializes from it the per-machine environment and the
' company deploy configuration. Neither property caches its result: each access reads its file
' again, and a missing file throws CronoException.
Imports System.IO
Imports ValmeZo.Language
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql

Public Class DeployContext

    Shared ReadOnly Property Directory As DirectoryInfo
        Get
            Return "{git:CronoETL}\deploy".ToDirectoryInfo
        End Get
    End Property

    Public Shared ReadOnly Property Enviroment() As DeployEnvironment
        Get
            ' The environment file is chosen by the build machine's computer name, so each machine
            ' needs its own file in the deploy directory.
            Dim f = Directory.Combine(Device.ComputerName & ".enviroment", FileExtensions.txt)
            If Not f.Exists Then
                Throw New CronoException(TheEnvironmentFileDoesNotExists.ToFormatDotNet(f.FullName))
            End If
            Return f.CronoXmlHeader(Of DeployEnvironment)
        End Get
    End Property

    Public Shared ReadOnly Property Config() As CompanyDeployConfiguration
        Get
            Dim f = Directory.Combine("CronoCompany.config")
            If Not f.Exists Then
                ' The missing company config file is reported with the same message literal as the
                ' environment file.
                Throw New CronoException(TheEnvironmentFileDoesNotExists.ToFormatDotNet(f.FullName))
            End If
            Return f.CronoDeserialize(Of CompanyDeployConfiguration)
        End Get
    End Property

End Class
