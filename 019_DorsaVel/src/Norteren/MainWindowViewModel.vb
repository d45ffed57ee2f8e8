' Drives the main window: it holds the selected database and the user's selections of projects,
' issues, dedication commits and logs. It recomputes the issue, dedication and log lists from
' those selections whenever property-changed notifications fire. Switching database resets the
' label filters and selection collections, and re-selects projects by name in the new database.
' Handlers on the selection collections fill in the imputation repository and task description.
' Update runs repository updates on a background thread and then reloads the databases. A
' one-minute timer refreshes the elapsed-time text since the last dedication commit.
Imports System.Collections.ObjectModel
Imports System.Windows.Threading
Imports DralaZa
Imports ValmeZo
Imports ValmeZo.Model
Imports Sydadex.Sql

Namespace Norteren
Public Class MainWindowViewModel
  Inherits NotifyPropertyChanged

  Public Property SelectedView As CronodoroViews
    Get
      Return _SelectedView
    End Get
    Set(value As CronodoroViews)
      _SelectedView = value
      RaisePropertyChanged(NameOf(SelectedView))
    End Set
  End Property
  Private _SelectedView As CronodoroViews

  Public Property StatusBarText As String
    Get
      Return _StatusBarText
    End Get
    Set(value As String)
      _StatusBarText = value
      RaisePropertyChanged(NameOf(StatusBarText))
    End Set
  End Property
  Private _StatusBarText As String

  Public Property StatusBarImage As System.Windows.Media.ImageSource
    Get
      Return _StatusBarImage
    End Get
    Set(value As System.Windows.Media.ImageSource)
      _StatusBarImage = value
      RaisePropertyChanged(NameOf(StatusBarImage))
    End Set
  End Property
  Private _StatusBarImage As System.Windows.Media.ImageSource

  Public Property IsUpdating As Boolean
    Get
      Return _IsUpdating
    End Get
    Set(value As Boolean)
      _IsUpdating = value
      RaisePropertyChanged(NameOf(IsUpdating))
      ' Re-evaluating the command here is what keeps Update disabled while an update is running.
      UpdateCommand.RaiseCanExecuteChanged()
    End Set
  End Property
  Private _IsUpdating As Boolean

  Public Property TimeFilter As TimeFilter
    Get
      Return _TimeFilter
    End Get
    Set(value As TimeFilter)
      _TimeFilter = value
      RaisePropertyChanged(NameOf(TimeFilter))
      ' DedicationCommits is filtered by TimeFilter, so the view must re-read it when the filter
      ' changes.
      RaisePropertyChanged(NameOf(DedicationCommits))
    End Set
  End Property
  Private _TimeFilter As TimeFilter = TimeFilter.Today

#Region "Database"
  Public Property Databases As IEnumerable(Of CronodoroDb)
    Get
      Return _Databases
    End Get
    Set(value As IEnumerable(Of CronodoroDb))
      _Databases = value
      RaisePropertyChanged(NameOf(Databases))
    End Set
  End Property
  Private _Databases As IEnumerable(Of CronodoroDb)

  Public Property SelectedDatabase As CronodoroDb
    Get
      Return _SelectedDatabase
    End Get
    Set(value As CronodoroDb)
      ' Project names are captured before switching because the new database has its own project
      ' objects, and the selection can only be carried over by matching names.
      Dim projectsSelecionados As List(Of String) = SelectedProjects.Select(Function(project) project.ProjectName).ToList
      _SelectedDatabase = value
      ' Labels come from the repositories of the selected database, so the label list and both
      ' label filters are reset.
      RaisePropertyChanged(NameOf(AllLabels))
      ExcludedLabels = Nothing
      SelectedLabel = Nothing
      RaisePropertyChanged(NameOf(SelectedDatabase))
      RaisePropertyChanged(NameOf(Projects))
      RaisePropertyChanged(NameOf(RepositoriesWithIssues))
      ' Starts or stops the elapsed-time timer to match the new database's last dedication commit.
      ReloadLastDedicationCommit()
      SelectedImputationRepository = Nothing
      TaskDescription = Nothing
      ' A project stays selected only if a project with the same ProjectName exists in the new
      ' database. For example, selecting "A" and "B" and switching to a database with only "A"
      ' leaves just "A" selected.
      SetSelectedProjects(Projects.EmptyIfNull.Where(Function(project) projectsSelecionados.Contains(project.ProjectName)))
      ' Clearing each selection collection raises its CollectionChanged event, so the matching
      ' handler further down runs.
      SelectedDedicationCommits.Clear()
      SelectedLogs.Clear()
      SelectedIssues.Clear()
    End Set
  End Property
  Private _SelectedDatabase As CronodoroDb

  ''' <summary>
  ''' Rebuilds one CronodoroDb per configured directory and keeps the previous database selected by
  ''' Name. If that name is gone, SelectedDatabase becomes Nothing; on first load it is the first
  ''' database, if any.
  ''' </summary>
  Private Sub ReloadDatabases()
    Dim previousDatabase As CronodoroDb = Me.SelectedDatabase
    Dim config As CronodoroConfig = ReadConfig()
    Databases = config.DatabasesDirectories.EmptyIfNull.Select(Function(dir) New CronodoroDb(dir)).ToList
    If previousDatabase IsNot Nothing Then
      SelectedDatabase = _Databases?.FirstOrDefault(Function(db) db.Name = previousDatabase.Name)
    Else
      SelectedDatabase = _Databases?.FirstOrDefault
    End If
  End Sub

  ''' <summary>
  ''' If the desktop configuration cannot be deserialized, a single database directory under the
  ''' temp directory is created and used. The GitHub token is always taken from the common
  ''' configuration, overriding whatever the file held.
  ''' </summary>
  Private Function ReadConfig() As CronodoroConfig
    Dim cronodoroConfig As CronodoroConfig = Files.NorterenDesktopConfiguration.TryYamlDeserialize(Of CronodoroConfig)
    If cronodoroConfig Is Nothing Then
      Dim dir As IO.DirectoryInfo = SydadexDirectories.TempDirectory.CombineDirectory("CronodoroClient").CreateIfNotExists
      cronodoroConfig = New CronodoroConfig({dir})
    End If
    cronodoroConfig.GithubToken = Config.Common.GitHubToken.Token
    Return cronodoroConfig
  End Function

#End Region

#Region "Labels"
  ''' <summary>
  ''' Label names are de-duplicated after sorting by name, so the first label with a given name
  ''' wins. If two repositories both define "bug", only one "bug" is yielded. Being an iterator, it
  ''' recomputes on every enumeration.
  ''' </summary>
  Public ReadOnly Iterator Property AllLabels As IEnumerable(Of CronodoroLabel)
    Get
      Dim labels As HashSet(Of String) = New HashSet(Of String)
      For Each label As CronodoroLabel In (SelectedDatabase?.Repositories).EmptyIfNull.SelectMany(Function(r) r.Labels.EmptyIfNull).OrderBy(Function(l) l.Name)
        If labels.Contains(label.Name) Then Continue For
        labels.Add(label.Name)
        Yield label
      Next
    End Get
  End Property

  ''' <summary>
  ''' Changing the excluded labels changes which issues pass the filter, so Issues is re-raised.
  ''' </summary>
  Public Property ExcludedLabels As IEnumerable(Of CronodoroLabel)
    Get
      Return _ExcludedLabels
    End Get
    Set(value As IEnumerable(Of CronodoroLabel))
      _ExcludedLabels = value
      RaisePropertyChanged(NameOf(ExcludedLabels))
      RaisePropertyChanged(NameOf(Issues))
      ClearLabelFiltersCommand.RaiseCanExecuteChanged()
    End Set
  End Property
  Private _ExcludedLabels As IEnumerable(Of CronodoroLabel)

  Public Property SelectedLabel As CronodoroLabel
    Get
      Return _SelectedLabel
    End Get
    Set(value As CronodoroLabel)
      _SelectedLabel = value
      RaisePropertyChanged(NameOf(SelectedLabel))
      RaisePropertyChanged(NameOf(Issues))
      ClearLabelFiltersCommand.RaiseCanExecuteChanged()
    End Set
  End Property
  Private _SelectedLabel As CronodoroLabel
#End Region

#Region "Projects"
  ''' <summary>
  ''' Only repositories with issues enabled are listed, sorted by FullName. The list is empty when
  ''' no database is selected.
  ''' </summary>
  Public ReadOnly Property RepositoriesWithIssues As IEnumerable(Of CronodoroRepo)
    Get
      Return (SelectedDatabase?.Repositories).EmptyIfNull.Where(Function(repo) repo.HasIssuesEnabled).OrderBy(Function(repo) repo.FullName)
    End Get
  End Property

  Public ReadOnly Property Projects As IEnumerable(Of CronodoroProject)
    Get
      ' Returns Nothing when no database is selected; callers wrap it with EmptyIfNull.
      Return SelectedDatabase?.Projects
    End Get
  End Property

  ''' <summary>
  ''' Declared WithEvents so the Handles clause on OnSelectedProjectsChanged receives its
  ''' CollectionChanged events.
  ''' </summary>
  Private WithEvents _SelectedProjects As ObservableCollection(Of CronodoroProject) = New ObservableCollection(Of CronodoroProject)

  Public ReadOnly Property SelectedProjects As ObservableCollection(Of CronodoroProject)
    Get
      Return _SelectedProjects
    End Get
  End Property

  ''' <summary>
  ''' An empty selection means every project. With nothing selected, issues, commits and logs come
  ''' from all projects of the database.
  ''' </summary>
  Private ReadOnly Property SelectedProjectsOrAll As IEnumerable(Of CronodoroProject)
    Get
      Return SelectedProjects.IfIsNullOrEmpty(Projects)
    End Get
  End Property

  Public ReadOnly Property SelectedRepositories() As IEnumerable(Of CronodoroRepo)
    Get
      Return SelectedProjectsOrAll.EmptyIfNull.SelectMany(Function(project) project.Repositories)
    End Get
  End Property
#End Region

#Region "Issues"
  Private WithEvents _SelectedIssues As ObservableCollection(Of IssueViewModel) = New ObservableCollection(Of IssueViewModel)

  Public ReadOnly Property SelectedIssues As ObservableCollection(Of IssueViewModel)
    Get
      Return _SelectedIssues
    End Get
  End Property

  ''' <summary>
  ''' An issue is kept if it is open, carries none of the excluded label names, and, when a label is
  ''' selected, carries that label name. Each enumeration creates new IssueViewModel instances.
  ''' </summary>
  Public ReadOnly Property Issues As IEnumerable(Of IssueViewModel)
    Get
      Dim openIssues As IEnumerable(Of CronodoroIssue) = SelectedProjectsOrAll.SelectMany(Function(p) p.Issues).Where(Function(i) i.IsOpen)
      Dim excludedLabelNames As List(Of String) = ExcludedLabels.EmptyIfNull.Select(Function(label) label.Name).ToList
      Return openIssues.
        Where(Function(issue) Not issue.Labels.EmptyIfNull.Any(Function(label) excludedLabelNames.Contains(label.Name))).
        Where(Function(issue) SelectedLabel Is Nothing OrElse issue.Labels.Any(Function(label) label.Name = SelectedLabel.Name)).
        Select(Function(issue) New IssueViewModel(issue))
    End Get
  End Property
#End Region

#Region "Dedications"
  Private WithEvents _SelectedDedicationCommits As ObservableCollection(Of CronodoroCommit) = New ObservableCollection(Of CronodoroCommit)

  Public ReadOnly Property SelectedDedicationCommits As ObservableCollection(Of CronodoroCommit)
    Get
      Return _SelectedDedicationCommits
    End Get
  End Property

  ''' <summary>
  ''' Dedication commits of the selected projects (or all projects), narrowed by the current
  ''' TimeFilter through ApplyFilter.
  ''' </summary>
  Public ReadOnly Property DedicationCommits As IEnumerable(Of CronodoroCommit)
    Get
      Dim sourceProjects = SelectedProjectsOrAll.IfIsNullOrEmpty(Projects)
      Dim commits = sourceProjects.SelectMany(Function(p) p.DedicationCommits)
      Return commits.ApplyFilter(TimeFilter)
    End Get
  End Property
#End Region

#Region "Logs"
  Private WithEvents _SelectedLogs As ObservableCollection(Of CronodoroCommit) = New ObservableCollection(Of CronodoroCommit)

  Public ReadOnly Property SelectedLogs As ObservableCollection(Of CronodoroCommit)
    Get
      Return _SelectedLogs
    End Get
  End Property

  ''' <summary>
  ''' Unlike DedicationCommits, logs are not narrowed by TimeFilter.
  ''' </summary>
  Public ReadOnly Property Logs As IEnumerable(Of CronodoroCommit)
    Get
      Dim sourceProjects = SelectedProjectsOrAll
      Dim commits = sourceProjects.SelectMany(Function(p) p.LogCommits)
      Return commits
    End Get
  End Property

#End Region

#Region "Last Dedication Commit"

  ''' <summary>
  ''' Runs only while a last dedication commit exists. Each tick re-raises the elapsed-time text.
  ''' </summary>
  Private ReadOnly LastDedicationCommitTimer As DispatcherTimer

  Public ReadOnly Property LastDedicationCommit As CronodoroCommit
    Get
      Return _LastDedicationCommit
    End Get
  End Property
  Private _LastDedicationCommit As CronodoroCommit

  Private Sub ReloadLastDedicationCommit()
    ' The first dedication commit the database yields is taken as the last one; it is Nothing when
    ' there is no database or no commit.
    _LastDedicationCommit = SelectedDatabase?.DedicationCommits.FirstOrDefault
    RaisePropertyChanged(NameOf(LastDedicationCommit))
    If LastDedicationCommit IsNot Nothing AndAlso Not LastDedicationCommitTimer.IsEnabled Then
      LastDedicationCommitTimer.Start()
    ElseIf LastDedicationCommit Is Nothing AndAlso LastDedicationCommitTimer.IsEnabled Then
      LastDedicationCommitTimer.Stop()
    End If
  End Sub

  Public ReadOnly Property TimeElapsedSinceLastDedicationCommit As String
    Get
      ' Nothing when there is no last commit; otherwise the elapsed time is formatted into the
      ' ParameterAgo literal.
      Dim ts As TimeSpan? = LastDedicationCommit?.Datetime.TimeSpanElapsed
      If ts IsNot Nothing Then
        Return String.Format(ValmeZo.Language.Literals.ParameterAgo, ts.Value.ToElpasedTimeString)
      End If
      Return Nothing
    End Get
  End Property

#End Region

#Region "Imputation"
  Public Property SelectedImputationRepository As CronodoroRepo
    Get
      Return _SelectedImputationRepository
    End Get
    Set(value As CronodoroRepo)
      _SelectedImputationRepository = value
      RaisePropertyChanged(NameOf(SelectedImputationRepository))
    End Set
  End Property
  Private _SelectedImputationRepository As CronodoroRepo

  Public Property TaskDescription As String
    Get
      Return _TaskDescription
    End Get
    Set(value As String)
      _TaskDescription = value
      RaisePropertyChanged(NameOf(TaskDescription))
      ClearTaskDescriptionCommand.RaiseCanExecuteChanged()
      ImputeDedicationCommand.RaiseCanExecuteChanged()
    End Set
  End Property
  Private _TaskDescription As String

  Public Property OpenImputationAfterCreate As Boolean
    Get
      Return _OpenImputationAfterCreate
    End Get
    Set(value As Boolean)
      _OpenImputationAfterCreate = value
      RaisePropertyChanged(NameOf(OpenImputationAfterCreate))
    End Set
  End Property
  Private _OpenImputationAfterCreate As Boolean

  ''' <summary>
  ''' The timer must exist before ReloadDatabases, because setting SelectedDatabase calls
  ''' ReloadLastDedicationCommit, which reads it. The command properties are initialized before this
  ''' body runs, so the setters can raise CanExecuteChanged on them.
  ''' </summary>
  Public Sub New()
    LastDedicationCommitTimer = New DispatcherTimer
    LastDedicationCommitTimer.Interval = New TimeSpan(0, 1, 0)
    AddHandler LastDedicationCommitTimer.Tick, Sub() RaisePropertyChanged(NameOf(TimeElapsedSinceLastDedicationCommit))
    ReloadDatabases()
  End Sub

#End Region

#Region "Update"
  ''' <summary>
  ''' CanExecute is re-queried from the IsUpdating setter.
  ''' </summary>
  Public ReadOnly Property UpdateCommand As Comando = New Comando(AddressOf Update, Function() Not IsUpdating)

  ''' <summary>
  ''' Runs on the UI thread up to the Await, and the repository updates run on the thread pool. Any
  ''' exception is shown to the user. Whether the update succeeds or fails, the status bar is
  ''' cleared, the databases are reloaded and the command is re-enabled.
  ''' </summary>
  Private Async Sub Update()
    IsUpdating = True
    StatusBarImage = Recursos.BitmapImage("/Resources/img/loading4.gif")
    Try
      Await Task.Run(Sub() UpdateRepositories())
    Catch ex As Exception
      UserInteraction.Box(ex)
    Finally
      SetStatusbarText(Nothing)
      StatusBarImage = Nothing
      ReloadDatabases()
      IsUpdating = False
    End Try
  End Sub
#End Region

  ''' <summary>
  ''' Enabled only while some project is selected; re-evaluated in OnSelectedProjectsChanged.
  ''' </summary>
  Public ReadOnly Property ClearSelectionCommand As Comando = New Comando(Sub() SelectedProjects.Clear, Function() Not SelectedProjects.IsEmpty)
  Public ReadOnly Property ConfigurationCommand As Comando = New Comando(AddressOf OpenConfiguration)
  Public ReadOnly Property NewDedicationCommand As Comando = New Comando(AddressOf NewDedication)
  ''' <summary>
  ''' Enabled while any label is excluded or a label is selected.
  ''' </summary>
  Public ReadOnly Property ClearLabelFiltersCommand As Comando = New Comando(AddressOf ClearLabelFilters, Function() ExcludedLabels.IsNotNullOrEmpty OrElse SelectedLabel IsNot Nothing)
  Public ReadOnly Property ClearTaskDescriptionCommand As Comando = New Comando(Sub() TaskDescription = Nothing, Function() TaskDescription.IsNotNullOrEmpty)
  ''' <summary>
  ''' Requires both a task description and a target repository.
  ''' </summary>
  Public ReadOnly Property ImputeDedicationCommand As Comando = New Comando(AddressOf ImputeDedication, Function() TaskDescription.IsNotNullOrEmpty AndAlso SelectedImputationRepository IsNot Nothing)
  Public ReadOnly Property OpenIssuesUrlCommand As Comando = New Comando(Sub(repo As CronodoroRepo) ValmeZo.ExtensionesDeFileInfo.Start(repo.IssuesUrl))
  Public ReadOnly Property OnCommitDoubleClickCommand As Comando = New Comando(AddressOf OnCommitDoubleClick)
  Public ReadOnly Property OnIssueDoubleClickCommand As Comando = New Comando(AddressOf OnIssueDoubleClick)
  Public ReadOnly Property OnRepositoryDoubleClickCommand As Comando = New Comando(AddressOf OnRepositoryDoubleClick)
  Public ReadOnly Property OnLogDoubleClickCommand As Comando = New Comando(AddressOf OnLogDoubleClick)
  Public ReadOnly Property OnIssueLabelClickCommand As Comando = New Comando(AddressOf OnIssueLabelClick)

  ''' <summary>
  ''' Databases are reloaded only when the configuration panel reports True.
  ''' </summary>
  Private Sub OpenConfiguration()
    If PanelConfiguration.Show() Then
      ReloadDatabases()
    End If
  End Sub

  ''' <summary>
  ''' Passes the first selected repository that has a tasks branch, or Nothing when none does.
  ''' </summary>
  Private Sub NewDedication()
    If PanelNewDedication.Show(SelectedDatabase, SelectedRepositories.Where(Function(repo) repo.HasTasksBranch).FirstOrDefault) Then
      ReloadDatabases()
    End If
  End Sub

  ''' <summary>
  ''' The value returned by CommitDedication is turned into a URL with GetCommitUrl. After a full
  ''' fetch of that repository, the dedication and log lists and the last dedication commit are
  ''' refreshed.
  ''' </summary>
  Private Sub ImputeDedication()
    Dim commitUrl As String = SelectedImputationRepository.CommitDedication(TaskDescription)
    If OpenImputationAfterCreate Then
      ValmeZo.ExtensionesDeFileInfo.Start(SelectedImputationRepository.GetCommitUrl(commitUrl))
    End If
    SelectedImputationRepository.FullFetch()
    RaisePropertyChanged(NameOf(DedicationCommits))
    RaisePropertyChanged(NameOf(Logs))
    ReloadLastDedicationCommit()
  End Sub

  ''' <summary>
  ''' Writes the backing fields directly so each notification is raised once, rather than once per
  ''' setter.
  ''' </summary>
  Private Sub ClearLabelFilters()
    _ExcludedLabels = Nothing
    _SelectedLabel = Nothing
    RaisePropertyChanged(NameOf(ExcludedLabels))
    RaisePropertyChanged(NameOf(SelectedLabel))
    RaisePropertyChanged(NameOf(Issues))
    ClearLabelFiltersCommand.RaiseCanExecuteChanged()
  End Sub

  ''' <summary>
  ''' Takes a snapshot of the repositories before looping and reports progress such as "3/5" ahead
  ''' of each repository name. Each repository's Update is called with True.
  ''' </summary>
  Private Sub UpdateRepositories()
    Dim repos As List(Of CronodoroRepo) = SelectedRepositories.ToList
    For i As Integer = 0 To repos.Count - 1
      Dim repo As CronodoroRepo = repos(i)
      SetStatusbarText($"{i + 1}/{repos.Count} {ValmeZo.Language.Literals.Updating} {repo.FullName}")
      repo.Update(True)
    Next
  End Sub

  ''' <summary>
  ''' This is called from the background update, so the property is set through the UI dispatcher.
  ''' Invoke waits until the UI thread has applied it.
  ''' </summary>
  Private Sub SetStatusbarText(text As String)
    SydadexApplication.Current.Dispatcher.Invoke(Sub() StatusBarText = text)
  End Sub

  ''' <summary>
  ''' True while SetSelectedProjects rebuilds the collection, so the per-item CollectionChanged
  ''' events are ignored and the refresh happens once at the end.
  ''' </summary>
  Private _IsResettingSelection As Boolean

  Private Sub SetSelectedProjects(newSelection As IEnumerable(Of CronodoroProject))
    _IsResettingSelection = True
    SelectedProjects.Clear()
    SelectedProjects.AddRange(newSelection)
    _IsResettingSelection = False
    OnSelectedProjectsChanged()
  End Sub

  ''' <summary>
  ''' Every list derived from the project selection is re-raised. The imputation repository is
  ''' preset only when the selection spans exactly one repository; with two repositories or none, it
  ''' is cleared.
  ''' </summary>
  Private Sub OnSelectedProjectsChanged() Handles _SelectedProjects.CollectionChanged
    If _IsResettingSelection Then Exit Sub
    RaisePropertyChanged(NameOf(Issues))
    RaisePropertyChanged(NameOf(DedicationCommits))
    RaisePropertyChanged(NameOf(Logs))
    RaisePropertyChanged(NameOf(SelectedRepositories))
    ClearSelectionCommand.RaiseCanExecuteChanged()
    If SelectedRepositories.Count = 1 Then
      SelectedImputationRepository = SelectedRepositories.Single
    Else
      SelectedImputationRepository = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Issues from one repository set that repository as the imputation target. A single issue gives
  ''' "Title #4", and issues #4 and #7 give the Issues literal followed by "#4 #7". Issues from
  ''' several repositories, or an empty selection, clear both values.
  ''' </summary>
  Private Sub OnSelectedIssuesChanged() Handles _SelectedIssues.CollectionChanged
    Dim repos As List(Of CronodoroRepo) = SelectedIssues.Select(Function(issue) issue.Repository).Distinct.ToList
    If repos.Count = 1 Then
      SelectedImputationRepository = repos.Single
      If SelectedIssues.Count = 1 Then
        TaskDescription = $"{SelectedIssues.Single.Title} #{SelectedIssues.Single.IssueNumber}"
      Else
        Dim issueNumbers As IEnumerable(Of String) = SelectedIssues.Select(Function(issue) $"#{issue.IssueNumber}")
        TaskDescription = $"{ValmeZo.Language.Literals.Issues} {issueNumbers.JoinSpace}"
      End If
    Else
      SelectedImputationRepository = Nothing
      TaskDescription = Nothing
    End If
  End Sub

  Private Sub OnSelectedDedicationCommitsChanged() Handles _SelectedDedicationCommits.CollectionChanged
    ChangeImputationFromCommits(SelectedDedicationCommits)
  End Sub

  Private Sub OnSelectedLogsChanged() Handles _SelectedLogs.CollectionChanged
    ChangeImputationFromCommits(SelectedLogs)
  End Sub

  ''' <summary>
  ''' Commits from one repository set it as the imputation target. The message becomes the task
  ''' description only for a single commit; two commits from the same repository set the repository
  ''' but clear the description. Mixed repositories, or no commits, clear both.
  ''' </summary>
  Private Sub ChangeImputationFromCommits(commits As IEnumerable(Of CronodoroCommit))
    Dim repos As List(Of CronodoroRepo) = commits.Select(Function(commit) commit.Repository).Distinct.ToList
    If repos.Count = 1 Then
      SelectedImputationRepository = repos.Single
      If commits.Count = 1 Then
        TaskDescription = commits.Single.Message
      Else
        TaskDescription = Nothing
      End If
    Else
      SelectedImputationRepository = Nothing
      TaskDescription = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Ctrl+click adds the label to the exclusions, keeping earlier ones. A plain click makes it the
  ''' one label issues must carry.
  ''' </summary>
  Private Sub OnIssueLabelClick(label As CronodoroLabel)
    If Device.IsControlKeyDown Then
      ExcludedLabels = ExcludedLabels.EmptyIfNull.ConcatOne(label)
    Else
      SelectedLabel = label
    End If
  End Sub

  Private Sub OnCommitDoubleClick(commit As CronodoroCommit)
    ValmeZo.ExtensionesDeFileInfo.Start(commit.Url)
  End Sub

  Private Sub OnIssueDoubleClick(issue As IssueViewModel)
    ValmeZo.ExtensionesDeFileInfo.Start(issue.Url)
  End Sub

  ''' <summary>
  ''' The repository Url is converted with ToUri before being opened, unlike the other double-click
  ''' handlers, which pass Url directly.
  ''' </summary>
  Private Sub OnRepositoryDoubleClick(repo As CronodoroRepo)
    ValmeZo.ExtensionesDeFileInfo.Start(repo.Url.ToUri)
  End Sub

  Private Sub OnLogDoubleClick(commit As CronodoroCommit)
    ValmeZo.ExtensionesDeFileInfo.Start(commit.Url)
  End Sub

End Class

End Namespace
