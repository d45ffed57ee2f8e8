Imports Sydadex.Sql

' Files the DralaZa jobs read: the Firebase command line (DeployFirebaseAction) and the desktop
' calendar's settings (CronodoroApp, and the DorsaVel Norteren panels that edit them).
Partial Public Class Files

    ''' <summary>The Firebase command line (firebase.cmd, installed by npm in a folder of the path).</summary>
    Public Shared ReadOnly Property Firebase As IO.FileInfo
        Get
            Return FindExecutable("firebase.cmd")
        End Get
    End Property

    ''' <summary>Settings (YAML) of the desktop calendar: the folders of its repositories and the GitHub token.</summary>
    Public Shared ReadOnly Property NorterenDesktopConfiguration As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("norteren-desktop.yaml")
        End Get
    End Property

End Class
