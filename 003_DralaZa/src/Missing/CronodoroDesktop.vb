Imports System.IO
Imports System.Runtime.CompilerServices
Imports LibGit2Sharp
Imports ValmeZo
Imports Sydadex.Sql

' What the desktop calendar (DorsaVel Norteren panels) reads of a store of mirrors: its repositories,
' their projects (Project.txt, ProjectConfig), issues and labels (GitHub, through the configured
' token), and the dedication and log commits of their "norteren" and "log" branches.

Partial Public Class CronodoroDb

    Public Sub New(dir As DirectoryInfo)
        Me.New(dir, Nothing)
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Directory.Name
        End Get
    End Property

    ''' <summary>The mirrors of the store (&lt;directory&gt;/&lt;owner&gt;/&lt;name&gt;.git).</summary>
    Public ReadOnly Property Repositories As IEnumerable(Of CronodoroRepo)
        Get
            If Not Directory.Exists Then Return Enumerable.Empty(Of CronodoroRepo)
            Return Directory.GetDirectories().SelectMany(Function(owner) owner.GetDirectories("*.git")).
                OrderBy(Function(d) d.FullName).Select(Function(d) New CronodoroRepo(d)).ToList
        End Get
    End Property

    Public ReadOnly Property RepositoriesWithTasksBranch As IEnumerable(Of CronodoroRepo)
        Get
            Return Repositories.Where(Function(r) r.HasTasksBranch).ToList
        End Get
    End Property

    ''' <summary>The repositories grouped by the project their Project.txt names (the repository's name when none).</summary>
    Public ReadOnly Property Projects As IEnumerable(Of CronodoroProject)
        Get
            Return Repositories.GroupBy(Function(r) r.ProjectName, StringComparer.OrdinalIgnoreCase).
                Select(Function(g) New CronodoroProject(g.Key, g.ToList)).OrderBy(Function(p) p.ProjectName).ToList
        End Get
    End Property

    ''' <summary>The dedication commits of every repository, newest first.</summary>
    Public ReadOnly Property DedicationCommits As IEnumerable(Of CronodoroCommit)
        Get
            Return Repositories.SelectMany(Function(r) r.DedicationCommits).OrderByDescending(Function(c) c.Datetime).ToList
        End Get
    End Property

    Public Function GetRepositoryDirectory(repo As GitHubRepository) As DirectoryInfo
        Return RepositoryDirectory(Directory, repo.FullName)
    End Function

    ''' <summary>Adds the store to the desktop calendar's settings (Files.NorterenDesktopConfiguration) when it isn't there.</summary>
    Public Sub SaveConfig()
        Dim file = Files.NorterenDesktopConfiguration
        Dim config = If(file.TryYamlDeserialize(Of CronodoroConfig), New CronodoroConfig(Enumerable.Empty(Of DirectoryInfo)))
        If config.DatabasesDirectories Is Nothing Then config.DatabasesDirectories = Enumerable.Empty(Of DirectoryInfo)
        If config.AddDatabaseDirectory(Directory) Then config.Save(file)
    End Sub

End Class

Partial Public Class CronodoroRepo

    ''' <summary>The repository's page on GitHub.</summary>
    Public ReadOnly Property Url As String
        Get
            Return $"https://github.com/{FullName}"
        End Get
    End Property

    Public ReadOnly Property IssuesUrl As Uri
        Get
            Return New Uri($"{Url}/issues")
        End Get
    End Property

    ''' <summary>The mirror has the branch of the dedications (CronodoroClient.NorterenBranchName).</summary>
    Public ReadOnly Property HasTasksBranch As Boolean
        Get
            Return Directory.IsNorterenEnabled
        End Get
    End Property

    ''' <summary>Adds a dedication (an empty commit with the message) to the repository's dedications branch on GitHub; gives its sha.</summary>
    Public Function CommitDedication(message As String) As String
        Return New CronodoroClient(CType(Config.Common.GitHubToken, IGitHubToken)).CommitDedication(FullName, message)
    End Function

    ''' <summary>Fetches every reference of the remote with the configured token.</summary>
    Public Sub FullFetch()
        Update(True)
    End Sub

    Public ReadOnly Property DedicationCommits As IEnumerable(Of CronodoroCommit)
        Get
            Return BranchCommits(CronodoroClient.NorterenBranchName, False)
        End Get
    End Property

    Public ReadOnly Property LogCommits As IEnumerable(Of CronodoroCommit)
        Get
            Return BranchCommits(CronodoroClient.LogBranchName, True)
        End Get
    End Property

    ''' <summary>Commits of the branch, newest first; none when the mirror hasn't the branch.</summary>
    Private Function BranchCommits(branchName As String, isLog As Boolean) As IEnumerable(Of CronodoroCommit)
        Using repo As New Repository(Directory.FullName)
            Dim branch = repo.Branches(branchName)
            If branch?.Tip Is Nothing Then Return Enumerable.Empty(Of CronodoroCommit)
            Return repo.Commits.QueryBy(New CommitFilter With {.IncludeReachableFrom = branch, .SortBy = CommitSortStrategies.Time}).
                Select(Function(c) New CronodoroCommit(c, Me) With {.IsLog = isLog}).ToList
        End Using
    End Function

    ''' <summary>The project settings (Project.txt at the root of the default branch); Nothing when there are none.</summary>
    Public ReadOnly Property ProjectConfig As ProjectConfig
        Get
            Using repo As New Repository(Directory.FullName)
                Dim blob = TryCast(repo.Head?.Tip?.Item(ValmeZo.ProjectConfig.FileName)?.Target, Blob)
                If blob Is Nothing Then Return Nothing
                Return blob.GetContentText.YamlDeserialize(Of ProjectConfig)
            End Using
        End Get
    End Property

    Public ReadOnly Property ProjectName As String
        Get
            Return If(ProjectConfig?.ProjectName, FullName.Split("/"c).Last)
        End Get
    End Property

    Private ReadOnly Property GitHub As GitHubRepository
        Get
            Dim parts = FullName.Split("/"c)
            Return New GitHubRepository(parts(0), parts(1), Config.Common.GitHubToken)
        End Get
    End Property

    Public ReadOnly Property HasIssuesEnabled As Boolean
        Get
            Return GitHub.OctokitRepository.HasIssues
        End Get
    End Property

    Public ReadOnly Property Labels As IEnumerable(Of CronodoroLabel)
        Get
            Dim parts = FullName.Split("/"c)
            Return CType(Config.Common.GitHubToken, IGitHubToken).OctokitClient.Issue.Labels.GetAllForRepository(parts(0), parts(1)).GetAwaiter.GetResult.
                Select(Function(l) New CronodoroLabel(l)).ToList
        End Get
    End Property

    ''' <summary>The issues of the repository on GitHub, open and closed.</summary>
    Public ReadOnly Property Issues As IEnumerable(Of CronodoroIssue)
        Get
            Return GitHub.GetIssues(Octokit.ItemStateFilter.All).Where(Function(i) i.PullRequest Is Nothing).
                Select(Function(i) New CronodoroIssue(i, Me)).ToList
        End Get
    End Property

End Class

''' <summary>The repositories of one project (Project.txt) of a store, and what the calendar reads of them.</summary>
Public Class CronodoroProject

    Public ReadOnly Property ProjectName As String
    Public ReadOnly Property Repositories As IEnumerable(Of CronodoroRepo)

    Public Sub New(projectName As String, repositories As IEnumerable(Of CronodoroRepo))
        Me.ProjectName = projectName
        Me.Repositories = repositories
    End Sub

    Public ReadOnly Property Issues As IEnumerable(Of CronodoroIssue)
        Get
            Return Repositories.Where(Function(r) r.HasIssuesEnabled).SelectMany(Function(r) r.Issues).ToList
        End Get
    End Property

    Public ReadOnly Property DedicationCommits As IEnumerable(Of CronodoroCommit)
        Get
            Return Repositories.SelectMany(Function(r) r.DedicationCommits).OrderByDescending(Function(c) c.Datetime).ToList
        End Get
    End Property

    Public ReadOnly Property LogCommits As IEnumerable(Of CronodoroCommit)
        Get
            Return Repositories.SelectMany(Function(r) r.LogCommits).OrderByDescending(Function(c) c.Datetime).ToList
        End Get
    End Property

End Class

''' <summary>A label of a repository's issues.</summary>
Public Class CronodoroLabel
    Public Property Id As Long
    Public Property Name As String
    Public Property Color As String

    Public Sub New(label As Octokit.Label)
        Id = label.Id
        Name = label.Name
        Color = label.Color
    End Sub
End Class

''' <summary>An issue of a repository, as GitHub gives it.</summary>
Public Class CronodoroIssue
    Public ReadOnly Property Repository As CronodoroRepo
    Public Property IssueNumber As Integer
    Public Property Title As String
    Public Property Author As String
    Public Property Url As Uri
    Public Property CreationDate As Date
    Public Property UpdatedDate As Date?
    Public Property ClosedDate As Date?
    Public Property IsOpen As Boolean
    Public Property Labels As IEnumerable(Of CronodoroLabel)
    Private ReadOnly CommentsCount As Integer

    Public Sub New(issue As Octokit.Issue, repo As CronodoroRepo)
        Repository = repo
        IssueNumber = issue.Number
        Title = issue.Title
        Author = issue.User?.Login
        Url = If(issue.HtmlUrl Is Nothing, Nothing, New Uri(issue.HtmlUrl))
        CreationDate = issue.CreatedAt.LocalDateTime
        UpdatedDate = issue.UpdatedAt?.LocalDateTime
        ClosedDate = issue.ClosedAt?.LocalDateTime
        IsOpen = issue.State.Value = Octokit.ItemState.Open
        Labels = issue.Labels.Select(Function(l) New CronodoroLabel(l)).ToList
        CommentsCount = issue.Comments
    End Sub

    Public ReadOnly Property RepositoryFullname As String
        Get
            Return Repository.FullName
        End Get
    End Property

    ''' <summary>The comments of the issue, read from GitHub.</summary>
    Public ReadOnly Property Comments As IEnumerable(Of GithubComment)
        Get
            If CommentsCount = 0 Then Return Enumerable.Empty(Of GithubComment)
            Dim parts = Repository.FullName.Split("/"c)
            Dim gh As New GitHubRepository(parts(0), parts(1), Config.Common.GitHubToken)
            Return gh.GetComments(gh.GetIssue(IssueNumber))
        End Get
    End Property
End Class

''' <summary>Deletes the local mirrors (CronodoroDb store of the machine) of the repositories.</summary>
Public Class DeleteLocalOctokitRepositories
    Inherits EngineAction

    Private ReadOnly RepositoriesToDelete As IEnumerable(Of OctokitRepository)

    Public Sub New(repositories As IEnumerable(Of OctokitRepository))
        RepositoriesToDelete = repositories
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        For Each repo In RepositoriesToDelete.EmptyIfNull
            Dim dir = CronodoroDb.GetLocalRepositoryDirectory(repo.FullName)
            If dir.Exists Then
                ' Git marks its object files read-only.
                For Each file In dir.EnumerateFiles("*", SearchOption.AllDirectories)
                    file.Attributes = FileAttributes.Normal
                Next
                dir.Delete(True)
            End If
        Next
    End Sub

    Public Overrides Function ToString() As String
        Return $"{Language.Literals.Delete} {String.Join(", ", RepositoriesToDelete.EmptyIfNull.Select(Function(r) r.FullName))}"
    End Function
End Class

Public Module ExtensionesDeGitHubCredentials

    ''' <summary>Login of the token's user.</summary>
    <Extension>
    Public Function Login(token As GitHubCredentials) As String
        Return CType(token, IGitHubToken).OctokitClient.User.Current.GetAwaiter.GetResult.Login
    End Function

    ''' <summary>Every repository the token's user can reach.</summary>
    <Extension>
    Public Function AllRepositories(token As GitHubCredentials) As IEnumerable(Of OctokitRepository)
        Return CType(token, IGitHubToken).OctokitClient.Repository.GetAllForCurrent.GetAwaiter.GetResult.
            Select(Function(r) New OctokitRepository(r.FullName, token)).ToList
    End Function

End Module
