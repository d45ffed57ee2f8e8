' Each test gets one GitHub-like repository from the single local server started for the class,
' reads it through a DralaZa view or client, and compares the rows with what was committed or
' sent. The test first calls ServedRepository, which builds a bare repository under a random name,
' registers it and sets the shared token; only then are the views read. Views get a fresh
' TranspileContext on each call. The issue, topic and branch tests also write through Octokit or
' IGithub before reading, so each write happens before the read.
Imports System.IO
Imports LocalServices
Imports DralaZa
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The github.* views and the issue job against the local GitHub replacement (stubs/LocalServices), reached
''' through the GITHUB_API_URL setting; it serves a git repository the test makes. Config.Common is shared by
''' the whole run: the classes that set it run in one collection, one after the other.
''' </summary>
<Xunit.Collection("Config.Common")>
Public Class GithubViewsTests

    ''' <summary>
    ''' The field is initialised once, on first use of the class, so GITHUB_API_URL is set before
    ''' any test builds a view.
    ''' </summary>
    Private Shared ReadOnly Server As HttpServer = StartServer()

    Private Shared Function StartServer() As HttpServer
        Dim s As New HttpServer
        s.Start()
        ' The variable is process-wide, so any later GitHub call in the run reads this server's
        ' address from it.
        Environment.SetEnvironmentVariable("GITHUB_API_URL", s.BaseUri.ToString)
        Return s
    End Function

    ''' <summary>A repository served as acme/{name}: main with two commits (README.md, src/a.sql; then src/b.sql), and a dev branch.</summary>
    Private Shared Function ServedRepository() As String
        ' Eight hex characters of a new GUID keep each test's repository apart on the one shared
        ' server.
        Dim name = "demo" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim dir = Directory.CreateTempSubdirectory("gh-served-").FullName
        ' The repository is bare: there is no working tree, and files exist only as blobs and
        ' trees written into the object database below.
        LibGit2Sharp.Repository.Init(dir, isBare:=True)
        Using repo As New LibGit2Sharp.Repository(dir)
            ' The first commit is stamped ten minutes back and the second five, so the second is
            ' the newer one. The commit view lists it first.
            Dim who As New LibGit2Sharp.Signature("Ana", "ana@example.test", DateTimeOffset.Now.AddMinutes(-10))
            Dim tree As New LibGit2Sharp.TreeDefinition
            tree.Add("README.md", repo.ObjectDatabase.CreateBlob(New MemoryStream(Text.Encoding.UTF8.GetBytes("# demo"))), LibGit2Sharp.Mode.NonExecutableFile)
            tree.Add("src/a.sql", repo.ObjectDatabase.CreateBlob(New MemoryStream(Text.Encoding.UTF8.GetBytes("select 1"))), LibGit2Sharp.Mode.NonExecutableFile)
            ' There are no parents, and False leaves the message unformatted. The commit is on no
            ' branch until the refs below name it.
            Dim first = repo.ObjectDatabase.CreateCommit(who, who, "first", repo.ObjectDatabase.CreateTree(tree), {}, False)
            ' The same TreeDefinition still holds README.md and src/a.sql, so the second tree has
            ' all three files.
            tree.Add("src/b.sql", repo.ObjectDatabase.CreateBlob(New MemoryStream(Text.Encoding.UTF8.GetBytes("select 2"))), LibGit2Sharp.Mode.NonExecutableFile)
            Dim later As New LibGit2Sharp.Signature("Ana", "ana@example.test", DateTimeOffset.Now.AddMinutes(-5))
            Dim second = repo.ObjectDatabase.CreateCommit(later, later, "second #etl", repo.ObjectDatabase.CreateTree(tree), {first}, False)
            ' main points to the second commit and dev to the first. HEAD is set to main, so main
            ' is the default branch the repository view reports.
            repo.Refs.Add("refs/heads/main", second.Id)
            repo.Refs.Add("refs/heads/dev", first.Id)
            repo.Refs.UpdateTarget("HEAD", "refs/heads/main")
        End Using
        Server.GitHub.AddRepository("acme", name, dir)
        ' This writes shared Config.Common on every call, which is why the class runs in its
        ' collection.
        Config.Common.GitHubToken = New GitHubCredentials With {.Name = "test", .Token = "test-token"}
        Return name
    End Function

    Private Shared Function Context() As TranspileContext
        Return New TranspileContext With {.EngineContext = New EngineContext}
    End Function

    Private Shared Function Rows(table As DataTable) As List(Of DataRow)
        Return table.Rows.Cast(Of DataRow).ToList
    End Function

    <Fact>
    Public Sub RepositoriesBranchesAndCommits_AreReadFromTheServedRepository()
        Dim name = ServedRepository()

        Dim repos = Rows(New GithubRepositoriesSydadexView().Table(Context))
        Dim branches = Rows(New GithubBranchesCronoView With {.RepositoryOwner = "acme", .RepositoryName = name}.IndividualTable(Context))
        Dim commits = Rows(New GithubCommitsSydadexView With {.RepositoryOwner = "acme", .RepositoryName = name}.IndividualTable(Context))

        Assert.Contains(repos, Function(r) CStr(r("FullName")) = $"acme/{name}" AndAlso CStr(r("DefaultBranch")) = "main")
        ' The branch order is sorted here, so the test does not depend on the order the view
        ' returns.
        Assert.Equal({"dev", "main"}, branches.Select(Function(r) CStr(r("Name"))).OrderBy(Function(n) n))
        Assert.Equal({"second #etl", "first"}, commits.Select(Function(r) CStr(r("Message"))))
        Assert.Equal("#etl", CStr(commits(0)("Hashtags")))
        Assert.Equal("ana@example.test", CStr(commits(0)("Email")))
        ' The head of main from the branch view must be the Sha of the newest commit row.
        Assert.Equal(CStr(branches.Single(Function(r) CStr(r("Name")) = "main")("Commit")), CStr(commits(0)("Sha")))
    End Sub

    <Fact>
    Public Sub TreeItemsAndBlobs_AreReadThroughTheApiAndTheMirror()
        Dim name = ServedRepository()
        ' Blob reading through the mirror needs a backup directory. One is made only if none is
        ' set, and it stays for the rest of the run.
        If Config.Common.BakDirectory Is Nothing Then Config.Common.BakDirectory = Directory.CreateTempSubdirectory("gh-bak-")

        Dim items = Rows(New GithubTreeItemsCronoView With {.RepositoryOwner = "acme", .RepositoryName = name, .Sha = "main"}.IndividualTable(Context))
        Dim blobs = Rows(New GithubBlobsCronoView With {.RepositoryOwner = "acme", .RepositoryName = name, .UseMirror = True}.IndividualTable(Context))

        ' Tree items include the "src" folder entry as well as the three files under main.
        Assert.Equal({"README.md", "src", "src/a.sql", "src/b.sql"}, items.Select(Function(r) CStr(r("Path"))))
        ' 8 is the UTF-8 byte length of "select 1".
        Assert.Equal(8L, CLng(items.Single(Function(r) CStr(r("Path")) = "src/a.sql")("Size")))
        ' There are three distinct blobs across both commits: README.md, a.sql and b.sql. The
        ' first commit's blobs are the same objects that the second commit reuses.
        Assert.Equal(3, blobs.Count)
        Assert.Contains(blobs, Function(r) CStr(r("LastPath")) = "src/b.sql")
    End Sub

    <Fact>
    Public Sub IssuesCommentsAndTopics_GiveBackWhatWasSent()
        Dim name = ServedRepository()
        Dim def As New GithubCreateIssue With {.Owner = "acme", .RepositoryName = name, .Token = "test-token", .Labels = {"bug"}, .Assignee = "ana"}

        ' The repository is new, so this is issue 1, which the comment call and the comments view
        ' below address.
        Dim url = CType(New Github, IGithub).CreateGithubIssue(def, "Load failed", "the log")
        Dim client = Config.Common.GitHubToken.OctokitClient
        ' This one comment makes the issue's Comments column 1, and its "#ops" is the hashtag read
        ' back.
        client.Issue.Comment.Create("acme", name, 1, "retried #ops").GetAwaiter.GetResult()
        client.Repository.ReplaceAllTopics("acme", name, New Octokit.RepositoryTopics({"etl", "sql"})).GetAwaiter.GetResult()

        Dim issues = Rows(New GithubIssuesSydadexView With {.RepositoryOwner = "acme", .RepositoryName = name}.IndividualTable(Context))
        Dim comments = Rows(New GithubCommentsCronoView With {.RepositoryOwner = "acme", .RepositoryName = name, .IssueNumber = 1, .IncludeBody = True}.IndividualTable(Context))
        Dim topics = Rows(New GithubRepositoryTopicsCronoView With {.RepositoryOwner = "acme", .RepositoryName = name}.IndividualTable(Context))

        ' The issue URL is built on the local server's base address.
        Assert.Equal($"{Server.BaseUri}acme/{name}/issues/1", url.ToString)
        Dim issue = issues.Single
        Assert.Equal("Load failed", CStr(issue("Title")))
        Assert.Equal("bug", CStr(issue("Labels")))
        Assert.Equal(1, CInt(issue("Comments")))
        Assert.Equal("#ops", CStr(comments.Single()("Hashtags")))
        Assert.Equal({"etl", "sql"}, topics.Select(Function(r) CStr(r("Topic"))))
    End Sub

    <Fact>
    Public Sub Discussions_AreReadThroughGraphQl()
        Dim name = ServedRepository()
        ' The discussion is placed straight into the server, since the view reads it through
        ' GraphQL.
        Server.GitHub.AddDiscussion("acme", name, "Nightly loads", "Can they run at 2am?", "Ideas")

        Dim discussions = Rows(New GithubDiscussionsSydadexView With {.RepositoryOwner = "acme", .RepositoryName = name, .IncludeBody = True}.IndividualTable(Context))

        Dim discussion = discussions.Single
        Assert.Equal("Nightly loads", CStr(discussion("Title")))
        Assert.Equal("Ideas", CStr(discussion("CategoryName")))
        Assert.Equal("Can they run at 2am?", CStr(discussion("Body")))
        Assert.False(CBool(discussion("IsClosed")))
    End Sub

    <Fact>
    Public Sub RateLimit_IsReadWithTheConfiguredToken()
        ServedRepository()

        ' A plain TranspileContext is used here, and only the "core" row of the rate limit is
        ' checked.
        Dim core = Rows(New GithubRateLimitSydadexView().Table(New TranspileContext)).Single(Function(r) CStr(r("key")) = "core")

        ' The last rate_limit request must carry the token set by ServedRepository, in the "token"
        ' scheme.
        Assert.Equal("token test-token", Server.Requests.Last(Function(r) r.Path = "rate_limit").Headers("Authorization"))
        Assert.Equal(5000, CInt(core("limit")))
        ' Remaining must equal limit minus used.
        Assert.Equal(5000 - CInt(core("used")), CInt(core("remaining")))
    End Sub

    ''' <summary>
    ''' The desktop calendar's dedication: a store mirrors the repository, a dedication is an empty commit on its tasks
    ''' ("norteren") branch on GitHub, and after the fetch the store reads it back as the last dedication of its project.
    ''' </summary>
    <Fact>
    Public Sub Dedication_IsCommittedOnTheTasksBranchAndReadBackFromTheStore()
        Dim name = ServedRepository()
        Dim client = Config.Common.GitHubToken.OctokitClient
        ' The tasks branch "norteren" is created at main's head so that it exists before the store
        ' mirrors the repository.
        Dim main = client.Git.Reference.Get("acme", name, "heads/main").GetAwaiter.GetResult.Object.Sha
        client.Git.Reference.Create("acme", name, New Octokit.NewReference("refs/heads/norteren", main)).GetAwaiter.GetResult()
        ' The store keeps its data in a new temporary folder, so earlier runs leave no dedications
        ' in it.
        Dim store As New CronodoroDb(Directory.CreateTempSubdirectory("cronodoro-"))

        Dim repo = store.GetOrAddRepo(New GitHubRepository("acme", name, Config.Common.GitHubToken))
        Dim sha = repo.CommitDedication("Review of the load")
        ' The fetch runs after the commit, so the store's copy includes the new dedication.
        repo.FullFetch()

        Assert.True(repo.HasTasksBranch)
        Dim dedication = store.DedicationCommits.First
        ' The Sha returned by CommitDedication must match the one read back from the store.
        Assert.Equal(sha, dedication.Sha)
        Assert.Equal("Review of the load", dedication.Message)
        Assert.Equal(name, store.Projects.Single.ProjectName)
        Assert.Equal({sha}, store.Projects.Single.DedicationCommits.Where(Function(c) c.Message = "Review of the load").Select(Function(c) c.Sha))
    End Sub

    <Fact>
    Public Sub GitHubFileStore_ReadsAndWritesTheFilesOfItsBranchFolder()
        Dim name = ServedRepository()
        Assert.NotNull(GetType(GitHubDirectoryLocation).Assembly) ' DralaZa loaded, as the program loads it: its github:// locations are found by their mark
        ' The location names owner, repository and branch separated by dots, followed by the
        ' folder within that branch.
        Dim store As New GitHubFileStore With {.Name = "scripts", .Location = $"github://acme.{name}.main/src"}

        Dim dir = store.DirectoryLocation(New EngineContext)
        ' The file is written under src on main through the GitHub location.
        dir.CombineFile("c.sql").WriteText("select 3")

        ' Each read asks the store for a new DirectoryLocation. Reading a.sql shows existing
        ' files, and reading c.sql shows the file written above.
        Assert.Equal("select 1", store.DirectoryLocation(New EngineContext).CombineFile("a.sql").ReadAllText)
        Assert.Equal("select 3", store.DirectoryLocation(New EngineContext).CombineFile("c.sql").ReadAllText)
    End Sub

End Class
