' Configuration dialog that loads the database directories from the desktop YAML file into an
' observable collection and lets the user replace the GitHub token through a separate token panel.
' On saving, it writes the token to the common config and rebuilds the YAML from the current
' collection. The constructor is private, so the shared Show method is the only way to open it, as
' a modal dialog.
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Sql
Imports DorsaVel.Paneles
Imports System.Collections.ObjectModel
Imports System.Windows

Namespace Norteren
Partial Public Class PanelConfiguration

    Inherits PanelBase

    Public Property GithubToken As GitHubToken

    Public ReadOnly Property GithubTokenString As String
        Get
            ' Produces one asterisk per token character, so the token's length is visible but its
            ' value is not.
            Return New String("*"c, (GithubToken?.Token).EmptyIfNull.Length)
        End Get
    End Property
    Public ReadOnly Property ConnectedUser As String
        Get
            ' Any exception while reading the login yields Nothing instead of reaching the
            ' binding.
            Try : Return If(GithubToken?.Login, Nothing) : Catch ex As Exception : Return Nothing : End Try
        End Get
    End Property

    Public Property Databases As ObservableCollection(Of CronodoroDb)

    Private Sub New()
        MyBase.New(Common.Language.Literals.Configuration)


        Me.InitializeComponent()

        Dim yaml = Files.NorterenDesktopConfiguration.TryYamlDeserialize(Of CronodoroConfig)
        Dim directories = yaml.DatabasesDirectories
        Dim databaseList = directories.Select(Function(d) New CronodoroDb(d)).ToList
        Me.Databases = New ObservableCollection(Of CronodoroDb)(databaseList)


        Me.StartSize = New Size(485, 410)

        Me.DataContext = New Clon(Me)

        Me.AcceptIconVisible = False

    End Sub

#Region "Codigo"

    Public ReadOnly Property ChangeGithubTokenCommand As New Comando(AddressOf ChangeGithubToken)
    Private Sub ChangeGithubToken()
        ' The token panel edits the existing token or a fresh one, and the property is only
        ' reassigned when that panel returns True.
        Dim token = Me.GithubToken.IfIsNull(Function() New GitHubToken)
        If PanelGitHubToken.Show(token) Then
            Me.GithubToken = token
        End If
    End Sub
    Public Overrides Function GuardarCambios() As Boolean

        Config.Common.GitHubToken = Me.GithubToken
        Config.Common.Save

        Dim yaml As New CronodoroConfig
        ' The YAML is rebuilt from scratch, so only directories still in Databases survive the
        ' save.
        yaml.DatabasesDirectories = Me.Databases.Select(Function(db) db.Directory).ToList
        yaml.Save(Files.NorterenDesktopConfiguration)

        Return True

    End Function

    Public Shadows Shared Function Show() As Boolean
        If (New PanelConfiguration).ShowDialog Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

End Class

End Namespace
