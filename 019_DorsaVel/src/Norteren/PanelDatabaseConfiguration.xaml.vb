' Dialog for one database that splits every repository reachable with the common GitHub token into
' two lists: repositories whose directory already exists on disk, and the rest. The user moves
' items between the lists through an exchange-lists helper bound to the two grids. When the dialog
' is accepted, Show compares each list with the disk again. It deletes the local copies of
' repositories left in the source list and downloads the repositories placed in the target list,
' running both as one batch in an execution panel.
Imports DralaZa
Imports ValmeZo
Imports ValmeZo.Model
Imports Sydadex.Sql
Imports DorsaVel.Paneles
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Core.Native
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Windows.Controls

Namespace Norteren
Partial Public Class PanelDatabaseConfiguration

    Inherits PanelBase
    Implements IExchangeListsControl(Of OctokitRepositoryViewModel)


    <ModelProperty()> _
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set
            Me._Name = Value
        End Set
    End Property
    Private _Name As String

    Public Property IsLoadingRepositories As Boolean
        Get
            Return _IsLoadingRepositories
        End Get
        Set
            Me._IsLoadingRepositories = Value
        End Set
    End Property
    Private _IsLoadingRepositories As Boolean

    ''' <summary>
    ''' Holds the repositories that should be on disk: those found locally at load time plus any the
    ''' user moves here.
    ''' </summary>
    Public Property DataTarget As ObservableCollection(Of OctokitRepositoryViewModel) Implements IExchangeListsControl(Of OctokitRepositoryViewModel).DataTarget
        Get
            Return _DownloadedRepositories
        End Get
        Set
            Me._DownloadedRepositories = Value
        End Set
    End Property
    Private _DownloadedRepositories As ObservableCollection(Of OctokitRepositoryViewModel)

    ''' <summary>
    ''' Holds the repositories that should not be on disk. On acceptance, any of these whose
    ''' directory still exists is deleted.
    ''' </summary>
    Public Property DataSource As ObservableCollection(Of OctokitRepositoryViewModel) Implements IExchangeListsControl(Of OctokitRepositoryViewModel).DataSource
        Get
            Return _NotDownloadedRepositories
        End Get
        Set
            Me._NotDownloadedRepositories = Value
        End Set
    End Property
    Private _NotDownloadedRepositories As ObservableCollection(Of OctokitRepositoryViewModel)

    Private ExchangeListHelper As ExchangeListsHelper(Of OctokitRepositoryViewModel)

    Private Db As CronodoroDb


#Region "Descargas"

    ''' <summary>
    ''' Called once from the constructor. Both a null token and any failure leave the two lists as
    ''' Nothing, and Show treats Nothing as empty.
    ''' </summary>
    Private Sub UpdateToken(token As GitHubToken)
        Try
            SetIsLoading(True)

            If token Is Nothing Then
                DataTarget = Nothing
                DataSource = Nothing
            Else
                Dim repos = token.AllRepositories.ToList

                ' Example: for repositories A, B and C where only B's directory exists, the target
                ' becomes {B} and the source {A, C}.
                Dim downloadedRepos = repos.Where(Function(repo) Db.GetRepositoryDirectory(repo).ExistsNow).ToList
                Dim notDownloadedRepos = repos.Except(downloadedRepos).ToList

                Dim Convert = Function(repo As OctokitRepository) New OctokitRepositoryViewModel(repo, Me.Db)

                ' OrderBy after the parallel projection restores a stable alphabetical order by
                ' full name.
                DataTarget = New ObservableCollection(Of OctokitRepositoryViewModel)(downloadedRepos.AsParallel.Select(Convert).OrderBy(Function(repo) repo.FullName))
                DataSource = New ObservableCollection(Of OctokitRepositoryViewModel)(notDownloadedRepos.AsParallel.Select(Convert).OrderBy(Function(repo) repo.FullName))
            End If
        Catch ex As Exception
            UserInteraction.Box(ex)
            DataTarget = Nothing
            DataSource = Nothing
        Finally
            SetIsLoading(False)
        End Try
    End Sub
    ''' <summary>
    ''' The property setters raise no change notification, so this broader notification refreshes
    ''' the bindings.
    ''' </summary>
    Private Sub SetIsLoading(isLoading As Boolean)
        Me.IsLoadingRepositories = isLoading
        Me.NotifySomePropertiesMightHaveChanged
    End Sub

#End Region

#Region "Location"

    Public ReadOnly Property DbLocation As DirectoryInfo
        Get
            Return Db.Directory
        End Get
    End Property
    Public ReadOnly Property OpenDbLocationCommand As New Comando(Sub() DbLocation.OpenInExplorer())

#End Region

    Private Sub New(db As CronodoroDb)
        MyBase.New(ValmeZo.Language.Literals.Database)
        InitializeComponent()
        ' Db must be assigned before UpdateToken, because the split into the two lists asks Db for
        ' each repository's directory.
        Me.Db = db
        ExchangeListHelper = New ExchangeListsHelper(Of OctokitRepositoryViewModel)(Me, NotDownloadedList, DownloadedList)
        EstablecerViewModel(db, False)
        UpdateToken(Config.Common.GitHubToken)
    End Sub

    Public ReadOnly Property ToDownloadCommand As New Comando(Sub() ExchangeListHelper.AddSelectedItemsToTarget())
    Public ReadOnly Property ToDeleteCommand As New Comando(Sub() ExchangeListHelper.RemoveSelectedItemsFromTarget())

    Public Overrides Function GuardarCambios() As Boolean
        ' The database config is only written when the base save succeeds. A False result keeps
        ' the panel from reporting success.
        If MyBase.GuardarCambios Then
            Db.SaveConfig()
            Return True
        Else
            Return False
        End If
    End Function
    Public Shadows Shared Function Show(db As CronodoroDb) As Boolean
        Dim panel As New PanelDatabaseConfiguration(db)
        If panel.ShowDialog Then

            ' The disk is checked again here, so items moved and then moved back cause no action.
            ' A repository moved to the source that exists locally is deleted, and one moved to
            ' the target that is missing is downloaded.
            Dim reposParaEliminar = panel.DataSource.EmptyIfNull.Where(Function(repo) repo.NorterenRepositoryDirectory.ExistsNow).Select(Function(repo) repo.OctokitRepository).ToList
            Dim reposParaDescargar = panel.DataTarget.EmptyIfNull.Where(Function(repo) Not repo.NorterenRepositoryDirectory.ExistsNow).Select(Function(repo) repo.OctokitRepository).ToList

            Dim actions As New ExecuteActionsAction
            If reposParaEliminar.IsNotEmpty Then actions.Actions = {New DeleteLocalOctokitRepositories(reposParaEliminar)}
            ' Deletion is placed first and the download action is appended after it. The array
            ' exists only if there was something to delete.
            If reposParaDescargar.IsNotEmpty Then actions.Actions = actions.Actions.EmptyIfNull.ConcatOne(New UpdateLocalOctokitRepositories(reposParaDescargar, panel.Db))
            ' The execution panel opens only when at least one action exists, yet acceptance still
            ' returns True when there is nothing to do.
            If actions.Actions.IsNotNullOrEmpty Then PanelEjecucion.ShowDialog(actions, EngineContext.Default, True)

            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Wraps a repository together with its database, so each row can resolve its own local
    ''' directory and open its properties.
    ''' </summary>
    Public Class OctokitRepositoryViewModel
        Inherits NotifyPropertyChanged
        Public ReadOnly Property Db As CronodoroDb
            Get
                Return _Db
            End Get
        End Property
        Private _Db As CronodoroDb
        Public ReadOnly Property FullName As String
            Get
                Return _FullName
            End Get
        End Property
        Private _FullName As String
        Public Property NorterenEnabled As Boolean
            Get
                Return _NorterenEnabled
            End Get
            Set
                Me._NorterenEnabled = Value
            End Set
        End Property
        Private _NorterenEnabled As Boolean

        Friend ReadOnly OctokitRepository As OctokitRepository


        Public ReadOnly Property NorterenRepositoryDirectory As DirectoryInfo
            Get
                Return Db.GetRepositoryDirectory(OctokitRepository)
            End Get
        End Property
        Public Sub New(repository As OctokitRepository, db As CronodoroDb)
            Me.OctokitRepository = repository
            Me._Db = db
            Me._FullName = OctokitRepository.FullName
            ' The flag is copied at construction and only refreshed through OpenProperties.
            Me.NorterenEnabled = OctokitRepository.NorterenEnabled
        End Sub

        Public ReadOnly Property OpenPropertiesCommand As New Comando(AddressOf OpenProperties)
        Private Sub OpenProperties()
            If PanelRepositoryProperties.Show(OctokitRepository) Then
                Me.NorterenEnabled = OctokitRepository.NorterenEnabled
                ' The NorterenEnabled setter does not notify, so the change is raised explicitly
                ' for the grid to update.
                Me.RaisePropertyChanged(NameOf(NorterenEnabled))
            End If
        End Sub

    End Class

End Class

End Namespace
