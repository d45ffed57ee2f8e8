Imports System.IO
Imports System.Net.Mail
Imports LibGit2Sharp
Imports ValmeZo
Imports Sydadex.Sql

Partial Public Class CronodoroCommit

    Public Property TreeSha As String
    ''' <summary>Shas of the parent commits, comma separated.</summary>
    Public Property Parents As String

    ''' <summary>A commit read through the API (no local mirror, so no Repository).</summary>
    Public Sub New(c As Octokit.GitHubCommit)
        Datetime = c.Commit.Author.Date.ToLocalTime.DateTime
        MailAddress = New MailAddress(c.Commit.Author.Email, c.Commit.Author.Name)
        Sha = c.Sha
        TreeSha = c.Commit.Tree?.Sha
        Parents = String.Join(",", If(c.Parents, New List(Of Octokit.GitReference)).Select(Function(p) p.Sha))
        Url = If(c.HtmlUrl Is Nothing, Nothing, New Uri(c.HtmlUrl))
        Dim maxSize = GetType(CronodoroCommit).GetPropertyByName("Message").MaxLength
        Dim text = c.Commit.Message.Left(maxSize).TrimAllWhitespace()
        Message = text.TextWithoutHashtags(GetEnumValues(Of ExecutionStatus).Select(Function(s) $"#{s.ToString()}"))
        Status = text.GetEnumHashtag(Of ExecutionStatus)
    End Sub

End Class

Partial Public Class CronodoroConfig

    Public Sub Save(file As FileInfo)
        file.Directory.Create()
        IO.File.WriteAllText(file.FullName, Me.YamlSerialize)
    End Sub

End Class

Partial Public Class CronodoroClient

    ''' <summary>Mirrors every repository the token can read that has no local mirror yet.</summary>
    Public Sub InitAll()
        For Each repo In Credentials.OctokitClient.GetAllRepositories
            If Not CronodoroDb.GetLocalRepositoryDirectory(repo.FullName).Exists Then
                Call New OctokitRepository(repo.FullName, Credentials).Mirror(CronodoroDb.BaseMirrorDirectory)
            End If
        Next
    End Sub

End Class

''' <summary>Who wrote a commit (or other interaction) and how long ago.</summary>
Public Interface ICronodoroUserInteraction
    ReadOnly Property NameAndMail As String
    Property MailAddress As MailAddress
    ReadOnly Property HoursElapsed As Integer
End Interface

Public Class CronodoroException
    Inherits SydadexException
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' Store of bare mirrors of GitHub repositories: &lt;directory&gt;/&lt;owner&gt;/&lt;name&gt;.git. The shared members
''' use the machine's mirror directory; an instance may use another directory.
''' </summary>
Public Class CronodoroDb

    Public ReadOnly Property Directory As DirectoryInfo
    Public ReadOnly Property App As CronodoroApp

    Public Sub New()
        Me.New(BaseMirrorDirectory, Nothing)
    End Sub

    Public Sub New(dir As DirectoryInfo, app As CronodoroApp)
        Me.Directory = dir
        Me.App = app
    End Sub

    Public Shared ReadOnly Property BaseMirrorDirectory As DirectoryInfo
        Get
            Return SydadexDirectories.MirrorDirectory
        End Get
    End Property

    Public Shared Function GetLocalRepositoryDirectory(fullname As String) As DirectoryInfo
        Return RepositoryDirectory(BaseMirrorDirectory, fullname)
    End Function

    Private Shared Function RepositoryDirectory(baseDir As DirectoryInfo, fullname As String) As DirectoryInfo
        Return New DirectoryInfo(Path.Combine(baseDir.FullName, fullname.Replace("/"c, Path.DirectorySeparatorChar) & ".git"))
    End Function

    ''' <summary>The mirror directories of the machine's store (owner/name.git).</summary>
    Public Shared Function AllRepoDirectories() As IEnumerable(Of DirectoryInfo)
        If Not BaseMirrorDirectory.Exists Then Return Enumerable.Empty(Of DirectoryInfo)
        Return BaseMirrorDirectory.GetDirectories().SelectMany(Function(owner) owner.GetDirectories("*.git")).ToList
    End Function

    ''' <summary>GitHub login of each commit mail address, kept in github-users.json of the store.</summary>
    Public Shared Function GithubUsers() As Dictionary(Of String, String)
        Dim file As New FileInfo(Path.Combine(BaseMirrorDirectory.FullName, "github-users.json"))
        If Not file.Exists Then Return New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Return New Dictionary(Of String, String)(Text.Json.JsonSerializer.Deserialize(Of Dictionary(Of String, String))(IO.File.ReadAllText(file.FullName)), StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>The mirror of a repository in this store, cloned when it is not there yet.</summary>
    Public Function GetOrAddRepo(repo As GitHubRepository) As CronodoroRepo
        Dim dir = RepositoryDirectory(Directory, repo.FullName)
        If Not dir.Exists Then
            Dim token = If(App?.Token, CType(Config.Common.GitHubToken, IGitHubToken))
            Call New OctokitRepository(repo.FullName, token).Mirror(Directory)
            dir.Refresh()
        End If
        Return New CronodoroRepo(dir)
    End Function

End Class

''' <summary>A local bare mirror of a GitHub repository.</summary>
Public Class CronodoroRepo

    Public ReadOnly Property Directory As DirectoryInfo

    Public Sub New(dir As DirectoryInfo)
        Me.Directory = dir
    End Sub

    ''' <summary>owner/name, from the mirror's place in the store.</summary>
    Public ReadOnly Property FullName As String
        Get
            Return Directory.CronodoroRepositoryFullName
        End Get
    End Property

    Public Function GetCommitUrl(sha As String) As Uri
        Return New Uri($"https://github.com/{FullName}/commit/{sha}")
    End Function

    ''' <summary>Fetches every reference of the remote (a mirror's fetch refspec is +refs/*:refs/*).</summary>
    Public Sub Update(credentials As IGitHubToken)
        Using repo As New Repository(Directory.FullName)
            Dim remote = repo.Network.Remotes.First
            Commands.Fetch(repo, remote.Name, remote.FetchRefSpecs.Select(Function(r) r.Specification), credentials.FetchOptions, Nothing)
        End Using
    End Sub

    ''' <summary>Fetches with the configured GitHub token.</summary>
    Public Sub Update(withConfiguredToken As Boolean)
        Update(If(withConfiguredToken, Config.Common.GitHubToken, Nothing))
    End Sub

    ''' <summary>Commits reachable from every branch, newest first.</summary>
    Public Function AllCronodoroCommits() As IEnumerable(Of CronodoroCommit)
        Using repo As New Repository(Directory.FullName)
            Dim filter As New CommitFilter With {.IncludeReachableFrom = repo.Branches.Where(Function(b) b.Tip IsNot Nothing).ToList, .SortBy = CommitSortStrategies.Time}
            Return repo.Commits.QueryBy(filter).Select(Function(c) New CronodoroCommit(c, Me)).ToList
        End Using
    End Function

    ''' <summary>Each blob once, with the newest commit, name and path it appears under; newest first.</summary>
    Public Function AllRepositoryBlobs() As IEnumerable(Of CronodoroBlob)
        Dim result As New List(Of CronodoroBlob)
        Dim seen As New HashSet(Of String)
        Using repo As New Repository(Directory.FullName)
            Dim filter As New CommitFilter With {.IncludeReachableFrom = repo.Branches.Where(Function(b) b.Tip IsNot Nothing).ToList, .SortBy = CommitSortStrategies.Time}
            For Each c In repo.Commits.QueryBy(filter)
                For Each entry In TreeEntries(c.Tree)
                    If entry.TargetType = TreeEntryTargetType.Blob AndAlso seen.Add(entry.Target.Sha) Then
                        result.Add(New CronodoroBlob With {
                            .Blob = entry.Target.Sha, .Size = DirectCast(entry.Target, Blob).Size, .LastCommit = c.Sha,
                            .LastCommitDate = c.Author.When.ToLocalTime.DateTime, .LastName = entry.Name, .LastPath = entry.Path})
                    End If
                Next
            Next
        End Using
        Return result
    End Function

    ''' <summary>Items of a tree, or of a commit's tree, recursively.</summary>
    Public Function GetTreeItems(sha As String) As IEnumerable(Of CronodoroTreeItem)
        Using repo As New Repository(Directory.FullName)
            Dim obj = repo.Lookup(sha)
            Dim tree = If(TryCast(obj, Tree), TryCast(obj, Commit)?.Tree)
            If tree Is Nothing Then Throw New CronodoroException($"No tree or commit {sha} in {FullName}")
            Return TreeEntries(tree).Select(Function(e) New CronodoroTreeItem With {
                .Name = e.Name, .Path = e.Path,
                .Size = If(e.TargetType = TreeEntryTargetType.Blob, CType(DirectCast(e.Target, Blob).Size, Long?), Nothing),
                .Blob = e.Target.Sha, .Mode = Convert.ToString(CInt(e.Mode), 8).PadLeft(6, "0"c)}).ToList
        End Using
    End Function

    Private Shared Iterator Function TreeEntries(tree As Tree) As IEnumerable(Of TreeEntry)
        For Each entry In tree
            Yield entry
            If entry.TargetType = TreeEntryTargetType.Tree Then
                For Each child In TreeEntries(DirectCast(entry.Target, Tree))
                    Yield child
                Next
            End If
        Next
    End Function

End Class

Public Class CronodoroTreeItem
    Public Property Name As String
    Public Property Path As String
    Public Property Size As Long?
    ''' <summary>Sha of the blob (or sub-tree).</summary>
    Public Property Blob As String
    Public Property Mode As String
End Class

Public Class CronodoroBlob
    Public Property Blob As String
    Public Property Size As Long
    Public Property LastCommit As String
    Public Property LastCommitDate As Date
    Public Property LastName As String
    Public Property LastPath As String
End Class

''' <summary>
''' A repository on GitHub, reached with a token: mirrors, commits on its branches and its project
''' settings (Project.txt). The GitHubRepository that UpdateLocalOctokitRepositories and
''' CronodoroDb.GetOrAddRepo take.
''' </summary>
Public Class OctokitRepository
    Inherits GitHubRepository

    Private ReadOnly Token As IGitHubToken

    Public Sub New(fullname As String, token As IGitHubToken)
        MyBase.New(fullname.Split("/"c)(0), fullname.Split("/"c)(1), token)
        Me.Token = token
    End Sub

    ''' <summary>The project settings at the root of the default branch; Nothing when the repository has none.</summary>
    Public ReadOnly Property ProjectConfig As ProjectConfig
        Get
            Dim parts = FullName.Split("/"c)
            Try
                Dim content = Token.OctokitClient.Repository.Content.GetAllContents(parts(0), parts(1), ValmeZo.ProjectConfig.FileName).GetAwaiter.GetResult.Single
                Return content.Content.YamlDeserialize(Of ProjectConfig)
            Catch ex As Octokit.NotFoundException
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>The calendar follows the repository unless its project settings say otherwise.</summary>
    Public ReadOnly Property NorterenEnabled As Boolean
        Get
            Return If(ProjectConfig?.NorterenEnabled, True)
        End Get
    End Property

    ''' <summary>Writes the project settings at the root of the default branch (one commit).</summary>
    Public Sub SaveConfig(config As ProjectConfig)
        Dim parts = FullName.Split("/"c)
        Dim contents = Token.OctokitClient.Repository.Content
        Dim yaml = config.YamlSerialize
        Dim message = $"{ValmeZo.ProjectConfig.FileName}"
        Try
            Dim current = contents.GetAllContents(parts(0), parts(1), ValmeZo.ProjectConfig.FileName).GetAwaiter.GetResult.Single
            contents.UpdateFile(parts(0), parts(1), ValmeZo.ProjectConfig.FileName, New Octokit.UpdateFileRequest(message, yaml, current.Sha)).GetAwaiter.GetResult()
        Catch ex As Octokit.NotFoundException
            contents.CreateFile(parts(0), parts(1), ValmeZo.ProjectConfig.FileName, New Octokit.CreateFileRequest(message, yaml)).GetAwaiter.GetResult()
        End Try
    End Sub

    ''' <summary>Clone address of the repository on the same host as the API (github.com for api.github.com).</summary>
    Public ReadOnly Property CloneUrl As String
        Get
            Dim api = ExtensionesDeOctokit.ApiBaseAddress
            Dim host = If(api.Host.Equals("api.github.com", StringComparison.OrdinalIgnoreCase), "https://github.com/", api.GetLeftPart(UriPartial.Authority) & "/")
            Return $"{host}{FullName}.git"
        End Get
    End Property

    ''' <summary>Bare clone of every reference into &lt;baseDir&gt;/&lt;owner&gt;/&lt;name&gt;.git.</summary>
    Public Function Mirror(baseDir As DirectoryInfo) As DirectoryInfo
        Dim dir As New DirectoryInfo(Path.Combine(baseDir.FullName, FullName.Replace("/"c, Path.DirectorySeparatorChar) & ".git"))
        Dim options = Token.CloneOptions
        options.IsBare = True
        Repository.Clone(CloneUrl, dir.FullName, options)
        Using repo As New Repository(dir.FullName)
            Dim origin = repo.Network.Remotes("origin")
            repo.Network.Remotes.Update(origin.Name, Sub(r) r.FetchRefSpecs = {"+refs/*:refs/*"})
            Commands.Fetch(repo, origin.Name, {"+refs/*:refs/*"}, Token.FetchOptions, Nothing)
            ' A mirror keeps the remote's own references, not the remote-tracking ones the clone made.
            For Each reference In repo.Refs.FromGlob("refs/remotes/*").ToList
                repo.Refs.Remove(reference)
            Next
        End Using
        Return dir
    End Function

    ''' <summary>Adds a commit with no changes (same tree) on top of the branch; returns its sha.</summary>
    Public Function EmptyCommit(message As String, branch As String) As String
        Dim client = Token.OctokitClient
        Dim parts = FullName.Split("/"c)
        Dim head = client.Git.Reference.Get(parts(0), parts(1), $"heads/{branch}").GetAwaiter.GetResult
        Dim parent = client.Git.Commit.Get(parts(0), parts(1), head.Object.Sha).GetAwaiter.GetResult
        Dim created = client.Git.Commit.Create(parts(0), parts(1), New Octokit.NewCommit(message, parent.Tree.Sha, parent.Sha)).GetAwaiter.GetResult
        client.Git.Reference.Update(parts(0), parts(1), $"heads/{branch}", New Octokit.ReferenceUpdate(created.Sha)).GetAwaiter.GetResult()
        Return created.Sha
    End Function

End Class

''' <summary>A local git working copy.</summary>
Public Class GitRepository

    Public ReadOnly Property Directory As DirectoryInfo
    Public ReadOnly Property Credentials As GitHubCredentials

    Public Sub New(dir As DirectoryInfo, credentials As GitHubCredentials)
        Me.Directory = dir
        Me.Credentials = credentials
    End Sub

    ''' <summary>Address of the first remote (origin), or Nothing.</summary>
    Public ReadOnly Property RemoteUrl As Uri
        Get
            Using repo As New Repository(Directory.FullName)
                Dim remote = If(repo.Network.Remotes("origin"), repo.Network.Remotes.FirstOrDefault)
                Return If(remote Is Nothing, Nothing, New Uri(remote.Url))
            End Using
        End Get
    End Property

End Class
