Imports System.IO
Imports Sydadex.Sql

' Folders the deploy actions read (DralaZa DeployToLocalPublicAction).
Partial Public Class SydadexDirectories

    ''' <summary>The local public folder of the deploy configuration (CompanyDeployConfiguration.LocalPublicDirectory).</summary>
    Public Shared ReadOnly Property LocalPublicDirectory As DirectoryInfo
        Get
            Return DeployContext.Config.LocalPublicDirectory
        End Get
    End Property

    ''' <summary>Copies of the released packages, under the configured backup folder; Nothing when none is configured.</summary>
    Public Shared ReadOnly Property SquirrelBaks As DirectoryInfo
        Get
            Return Config.Common?.BakDirectory?.CombineDirectory("Squirrel")
        End Get
    End Property

End Class
