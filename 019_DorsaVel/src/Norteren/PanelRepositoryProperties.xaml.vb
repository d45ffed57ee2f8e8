' Dialog that edits a repository's ProjectConfig through model properties. A YAML snapshot is
' taken at construction, and after the base save succeeds the config is saved only when its
' serialization differs from that snapshot.
Imports DralaZa
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.Paneles
Imports System.Windows
Imports System.Windows.Controls

Namespace Norteren
Partial Public Class PanelRepositoryProperties
    Inherits PanelBase

    <ModelProperty>
    Public Property ProjectName As String

    <ModelProperty>
    Public Property NorterenEnabled As Boolean

    Private ReadOnly Config As ProjectConfig
    Private ReadOnly Repository As OctokitRepository
    Private ReadOnly InitialConfig As String
    Private Sub New(repo As OctokitRepository)
        MyBase.New(literals.RepositoryProperties)
        InitializeComponent()
        Me.Repository = repo
        Me.Config = repo.ProjectConfig
        Me.Config.SetIfNull(Function() New ProjectConfig)
        ' The snapshot is taken before the config is bound as view model, so it holds the values
        ' as they were loaded.
        InitialConfig = Me.Config.YamlSerialize
        StartSize = New Size(520, 120)
        EstablecerViewModel(Me.Config)
        AcceptIconVisible = False
    End Sub
    Public Overrides Function GuardarCambios() As Boolean
        If MyBase.GuardarCambios Then
            ' Comparing serialized text means edits that end at the original values trigger no
            ' save.
            If Config.YamlSerialize <> InitialConfig Then
                Repository.SaveConfig(Config)
            End If
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function Show(repo As OctokitRepository) As Boolean
        Return New PanelRepositoryProperties(repo).ShowDialog
    End Function
End Class
End Namespace
