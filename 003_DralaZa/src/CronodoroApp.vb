' Loads the client configuration from a YAML file or builds a default one, then opens one
' CronodoroDb per configured directory, each holding a reference back to this app. Directories
' added at runtime update both the config and the database list, but reach the file only when Save
' is called.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

Public Class CronodoroApp
    Private Shared ReadOnly ConfigFile As FileInfo = Files.NorterenDesktopConfiguration

    Public Property Config As CronodoroConfig
    Public Property Token As GitHubToken
    Public Property Databases As List(Of CronodoroDb)

    Private Shared Function ReadConfig() As CronodoroConfig
        Dim cfg = ConfigFile.TryYamlDeserialize(Of CronodoroConfig)
        ' When the file cannot be deserialized, the default uses a single directory under the temp
        ' folder.
        If cfg Is Nothing Then
            Dim defaultDir = SydadexDirectories.TempDirectory.CombineDirectory("CronodoroClient").CreateIfNotExists
            cfg = New CronodoroConfig({defaultDir}, ValmeZo.Config.Common.GitHubToken)
        End If

        ' The token from the common config always replaces any token read from the file.
        cfg.GithubToken = ValmeZo.Config.Common.GitHubToken.Token

        Return cfg
    End Function

    Public Sub New()
        Me.New(ReadConfig)
    End Sub

    Public Sub New(config As CronodoroConfig)
        Me.Config = config
        Me.Token = New GitHubToken(config.GithubToken)
        ' A null directory list gives no databases instead of failing.
        Me.Databases = config.DatabasesDirectories.EmptyIfNull.Select(
                Function(dir) New CronodoroDb(dir, Me)
            ).ToList
    End Sub

    Public Function GetOctokitRepositoryByName(fullname As String) As OctokitRepository
        Return Token.GetRepositoryByName(fullname)
    End Function

    Public Function AddDatabase(dir As DirectoryInfo) As CronodoroDb
        Dim db = New CronodoroDb(dir, Me)
        ' The config is changed in memory only; call Save to persist it.
        Me.Config.DatabasesDirectories = Me.Config.DatabasesDirectories.ConcatOne(dir).ToList
        Me.Databases.Add(db)

        Return db
    End Function

    Public Sub Save()
        Me.Config.Save(ConfigFile)
    End Sub

    <Obsolete("Una vez implementado lo de las multi-db esta método estático debe desaparecer")>
    Shared Function DefaultDb() As CronodoroDb
        ' Each call rereads the config and builds a new app, returning Nothing when no directories
        ' are configured.
        Return New CronodoroApp().Databases.FirstOrDefault
    End Function
End Class
