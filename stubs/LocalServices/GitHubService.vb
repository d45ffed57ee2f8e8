' Local replacement (stubs/LocalServices): not GitHub. The REST routes Octokit calls for the program (the
' github.* views, GithubLog/JobFinalAction issues and gists, the github:// locations, the mirror), written
' from the callers: repositories, branches, commits, git trees, blobs, refs and contents are served from
' (and written to) local git repositories through LibGit2Sharp; issues, comments, labels, topics, custom
' properties, gists and discussions (GraphQL) are kept in memory as they are sent. Clones and fetches of
' {owner}/{name}.git go to `git upload-pack` (smart HTTP). login/oauth/ is GitHub's OAuth web flow for the
' desktop client: its authorize page signs in at once and redirects with a code.
Imports System.IO
Imports LibGit2Sharp

Public Class GitHubService
    Private ReadOnly Server As HttpServer
    Private ReadOnly Lock As New Object
    Private Counter As Integer = 1000
    Private ReadOnly Repos As New Dictionary(Of String, RepoState)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Gists As New List(Of JsonObject)
    Private ReadOnly Codes As New Dictionary(Of String, String)
    Private ReadOnly RequestsByToken As New Dictionary(Of String, Integer)

    ''' <summary>The signed-in user (owner of the gists it is sent).</summary>
    Public Property Login As String = "local-user"

    ''' <summary>Tokens handed out by the OAuth flow.</summary>
    Public ReadOnly Property Tokens As New List(Of String)

    Private Class RepoState
        Public Owner As String
        Public Name As String
        Public Path As String
        Public Id As Integer
        Public Topics As New List(Of String)
        Public Issues As New List(Of JsonObject)
        Public Comments As New Dictionary(Of Integer, List(Of JsonObject))
        Public Labels As New List(Of JsonObject)
        Public Properties As New JsonArray
        Public Discussions As New List(Of JsonObject)
    End Class

    Public Sub New(server As HttpServer)
        Me.Server = server
    End Sub

    Private ReadOnly Property Api As String
        Get
            Return $"{Server.BaseUri}api/v3/"
        End Get
    End Property

    Private Function NextId() As Integer
        Counter += 1
        Return Counter
    End Function

    ''' <summary>Serves the local git repository (bare or not) at path as owner/name.</summary>
    Public Sub AddRepository(owner As String, name As String, path As String)
        SyncLock Lock
            Repos($"{owner}/{name}") = New RepoState With {.Owner = owner, .Name = name, .Path = path, .Id = NextId()}
        End SyncLock
    End Sub

    ''' <summary>A discussion of the repository (discussions are made on GitHub's pages; the API only reads them).</summary>
    Public Sub AddDiscussion(owner As String, name As String, title As String, body As String, category As String)
        SyncLock Lock
            Dim r = Repos($"{owner}/{name}")
            Dim number = r.Discussions.Count + 1
            Dim now = Stamp(DateTimeOffset.UtcNow)
            r.Discussions.Add(New JsonObject From {
                {"number", number}, {"id", $"D_{NextId()}"}, {"title", title}, {"body", body}, {"createdAt", now}, {"updatedAt", now},
                {"closed", False}, {"url", $"{Server.BaseUri}{owner}/{name}/discussions/{number}"},
                {"category", New JsonObject From {{"id", $"DIC_{category}"}, {"name", category}}}})
        End SyncLock
    End Sub

    Private Shared Function Stamp(d As DateTimeOffset) As String
        Return d.UtcDateTime.ToString("yyyy-MM-ddTHH:mm:ssZ")
    End Function

    ''' <summary>
    ''' The id comes from String.GetHashCode, which .NET randomizes per process. A user's id
    ''' therefore changes between runs, unlike GitHub's fixed user ids.
    ''' </summary>
    Private Function UserJson(loginName As String) As JsonObject
        Return New JsonObject From {
            {"login", loginName}, {"id", Math.Abs(loginName.GetHashCode Mod 100000)}, {"node_id", $"U_{loginName}"}, {"type", "User"},
            {"site_admin", False}, {"url", $"{Api}users/{loginName}"}, {"html_url", $"{Server.BaseUri}{loginName}"},
            {"avatar_url", $"{Server.BaseUri}{loginName}.png"}}
    End Function

#Region "OAuth"
    Public Function OAuth(req As LocalRequest) As LocalResponse
        SyncLock Lock
            Select Case req.Path.Trim("/"c)
                ' The authorize page redirects with a code at once and shows no consent page. The
                ' redirect_uri is not checked against a registered callback.
                Case "login/oauth/authorize"
                    Dim code = Guid.NewGuid.ToString("N").Substring(0, 20)
                    Codes(code) = $"{req.Query("client_id")} {req.Query("redirect_uri")}"
                    Dim redirect = req.Query("redirect_uri")
                    Dim state = If(req.Query("state") Is Nothing, "", $"&state={Uri.EscapeDataString(req.Query("state"))}")
                    Return LocalResponse.Redirect($"{redirect}{If(redirect.Contains("?"), "&", "?")}code={code}{state}")
                Case "login/oauth/access_token"
                    Dim form = req.Form
                    Dim expected As String = Nothing
                    ' The client_secret is never compared. GitHub's token exchange requires it.
                    If Not Codes.TryGetValue(If(form("code"), ""), expected) OrElse expected <> $"{form("client_id")} {form("redirect_uri")}" Then
                        Return LocalResponse.FromText("error=bad_verification_code&error_description=The+code+passed+is+incorrect+or+expired.", "application/x-www-form-urlencoded")
                    End If
                    Codes.Remove(form("code"))
                    Dim token = "gho_" & Guid.NewGuid.ToString("N")
                    Tokens.Add(token)
                    Return LocalResponse.FromText($"access_token={token}&scope=repo%2Cgist&token_type=bearer", "application/x-www-form-urlencoded")
            End Select
            Return LocalResponse.NotFound
        End SyncLock
    End Function
#End Region

    Public Function Handle(req As LocalRequest) As LocalResponse
        Dim gitAt = req.Path.IndexOf(".git/", StringComparison.Ordinal)
        If gitAt > 0 Then Return GitTransport(req, req.Path.Substring(0, gitAt), req.Path.Substring(gitAt + 5))
        Dim s = req.Segments
        If s.Length = 0 Then Return LocalResponse.NotFound
        SyncLock Lock
            Dim token = If(req.BearerToken, "")
            ' Every request counts, including rate_limit calls, and the count never resets. GitHub
            ' does not count rate_limit calls against the limit.
            RequestsByToken(token) = If(RequestsByToken.ContainsKey(token), RequestsByToken(token), 0) + 1
            Select Case s(0)
                Case "rate_limit"
                    Dim used = RequestsByToken(token)
                    ' The limit is 5000 even for unauthenticated requests, where GitHub allows 60.
                    ' The remaining count can go below zero here, which GitHub never reports.
                    Dim core As New JsonObject From {{"limit", 5000}, {"used", used}, {"remaining", 5000 - used},
                        {"reset", New DateTimeOffset(Date.UtcNow.Date.AddHours(Date.UtcNow.Hour + 1)).ToUnixTimeSeconds}, {"resource", "core"}}
                    Return LocalResponse.FromJson(New JsonObject From {{"resources", New JsonObject From {{"core", core}}}, {"rate", core.DeepClone}})
                Case "user"
                    ' Any non-empty bearer token is accepted, including ones not in Tokens.
                    If token = "" Then Return LocalResponse.Error(401, "Requires authentication")
                    If s.Length = 1 Then Return LocalResponse.FromJson(UserJson(Login))
                    If s(1) = "repos" Then Return LocalResponse.FromJson(New JsonArray(Repos.Values.Select(Function(r) CType(RepoJson(r), JsonNode)).ToArray))
                Case "gists"
                    Return HandleGists(req, s)
                Case "graphql"
                    Return GraphQl(req)
                Case "orgs"
                    If s.Length = 4 AndAlso s(2) = "properties" AndAlso s(3) = "values" Then Return CustomProperties(req, s(1))
                Case "repos"
                    If s.Length < 3 Then Return LocalResponse.NotFound
                    Dim r As RepoState = Nothing
                    If Not Repos.TryGetValue($"{s(1)}/{s(2)}", r) Then Return LocalResponse.NotFound
                    Using git As New Repository(r.Path)
                        Return HandleRepo(req, r, git, s.Skip(3).ToArray)
                    End Using
            End Select
            Return LocalResponse.NotFound
        End SyncLock
    End Function

    Private Function RepoUrl(r As RepoState) As String
        Return $"{Api}repos/{r.Owner}/{r.Name}"
    End Function

    Private Function RepoJson(r As RepoState) As JsonObject
        Using git As New Repository(r.Path)
            Dim commits As DateTimeOffset = If(git.Head.Tip Is Nothing, DateTimeOffset.UtcNow, git.Head.Tip.Committer.When)
            Dim html = $"{Server.BaseUri}{r.Owner}/{r.Name}"
            Return New JsonObject From {
                {"id", r.Id}, {"node_id", $"R_{r.Id}"}, {"name", r.Name}, {"full_name", $"{r.Owner}/{r.Name}"},
                {"owner", UserJson(r.Owner)}, {"private", False}, {"visibility", "public"}, {"html_url", html},
                {"description", Nothing}, {"fork", False}, {"url", RepoUrl(r)}, {"clone_url", $"{html}.git"},
                {"git_url", $"{html}.git"}, {"ssh_url", $"{html}.git"}, {"svn_url", html},
                {"created_at", Stamp(commits)}, {"updated_at", Stamp(commits)},
                {"pushed_at", Stamp(commits)},
                {"default_branch", If(git.Head.FriendlyName, "main")}, {"archived", False}, {"disabled", False},
                {"open_issues_count", r.Issues.Where(Function(i) CStr(i("state")) = "open").Count}, {"open_issues", r.Issues.Where(Function(i) CStr(i("state")) = "open").Count},
                {"topics", New JsonArray(r.Topics.Select(Function(t) CType(JsonValue.Create(t), JsonNode)).ToArray)},
                {"has_issues", True}, {"has_discussions", r.Discussions.Count > 0}, {"size", 0}, {"stargazers_count", 0}, {"watchers_count", 0}, {"forks_count", 0}}
        End Using
    End Function

#Region "Repository routes"
    Private Function HandleRepo(req As LocalRequest, r As RepoState, git As Repository, s As String()) As LocalResponse
        If s.Length = 0 Then Return LocalResponse.FromJson(RepoJson(r))
        Select Case s(0)
            Case "branches"
                Dim list As New JsonArray
                For Each b In git.Branches.Where(Function(x) Not x.IsRemote AndAlso x.Tip IsNot Nothing).OrderBy(Function(x) x.FriendlyName)
                    list.Add(New JsonObject From {{"name", b.FriendlyName}, {"protected", False},
                             {"commit", New JsonObject From {{"sha", b.Tip.Sha}, {"url", $"{RepoUrl(r)}/commits/{b.Tip.Sha}"}}}})
                Next
                ' Lists here ignore page and per_page and return everything at once. GitHub pages
                ' such lists, 30 items per page by default, with Link headers.
                Return LocalResponse.FromJson(list)
            Case "commits"
                If s.Length = 2 Then
                    Dim c = ResolveCommit(git, s(1))
                    ' A single commit is returned without the files and stats fields that GitHub
                    ' includes.
                    Return If(c Is Nothing, LocalResponse.Error(422, "No commit found for SHA: " & s(1)), LocalResponse.FromJson(GitHubCommitJson(r, c)))
                End If
                Dim start = ResolveCommit(git, If(req.Query("sha"), "HEAD"))
                If start Is Nothing Then Return LocalResponse.Error(409, "Git Repository is empty.")
                Dim list As New JsonArray
                For Each c In git.Commits.QueryBy(New CommitFilter With {.IncludeReachableFrom = start, .SortBy = CommitSortStrategies.Time})
                    list.Add(GitHubCommitJson(r, c))
                Next
                ' All commits reachable from the start are returned in one list, with no paging.
                Return LocalResponse.FromJson(list)
            Case "git"
                Return HandleGitData(req, r, git, s.Skip(1).ToArray)
            Case "contents"
                Return HandleContents(req, r, git, String.Join("/", s.Skip(1)))
            Case "topics"
                If req.Method = "PUT" Then
                    r.Topics = req.Json()("names").AsArray.Select(Function(n) CStr(n)).ToList
                End If
                Return LocalResponse.FromJson(New JsonObject From {{"names", New JsonArray(r.Topics.Select(Function(t) CType(JsonValue.Create(t), JsonNode)).ToArray)}})
            Case "labels"
                Return LocalResponse.FromJson(New JsonArray(r.Labels.Select(Function(l) l.DeepClone).ToArray))
            Case "issues"
                Return HandleIssues(req, r, s.Skip(1).ToArray)
        End Select
        Return LocalResponse.NotFound
    End Function

    Private Shared Function ResolveCommit(git As Repository, reference As String) As Commit
        Dim b = git.Branches(reference)
        If b IsNot Nothing AndAlso b.Tip IsNot Nothing Then Return b.Tip
        Try
            Dim o = git.Lookup(reference)
            If TypeOf o Is Commit Then Return DirectCast(o, Commit)
            If TypeOf o Is TagAnnotation Then Return TryCast(DirectCast(o, TagAnnotation).Target, Commit)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Private Shared Function SignatureJson(sig As Signature) As JsonObject
        Return New JsonObject From {{"name", sig.Name}, {"email", sig.Email}, {"date", Stamp(sig.When)}}
    End Function

    ''' <summary>A commit as the git data API gives it (Octokit's Commit).</summary>
    Private Function CommitJson(r As RepoState, c As Commit) As JsonObject
        Return New JsonObject From {
            {"sha", c.Sha}, {"node_id", $"C_{c.Sha}"}, {"url", $"{RepoUrl(r)}/git/commits/{c.Sha}"},
            {"html_url", $"{Server.BaseUri}{r.Owner}/{r.Name}/commit/{c.Sha}"},
            {"author", SignatureJson(c.Author)}, {"committer", SignatureJson(c.Committer)}, {"message", c.Message.TrimEnd(ChrW(10))},
            {"tree", New JsonObject From {{"sha", c.Tree.Sha}, {"url", $"{RepoUrl(r)}/git/trees/{c.Tree.Sha}"}}},
            {"parents", New JsonArray(c.Parents.Select(Function(p) CType(New JsonObject From {{"sha", p.Sha}, {"url", $"{RepoUrl(r)}/git/commits/{p.Sha}"}}, JsonNode)).ToArray)},
            {"verification", New JsonObject From {{"verified", False}, {"reason", "unsigned"}}}}
    End Function

    ''' <summary>A commit as the commits route gives it (Octokit's GitHubCommit).</summary>
    Private Function GitHubCommitJson(r As RepoState, c As Commit) As JsonObject
        Dim inner = CommitJson(r, c)
        inner.Remove("sha") : inner.Remove("node_id") : inner.Remove("parents") : inner.Remove("html_url")
        inner("comment_count") = 0
        Return New JsonObject From {
            {"sha", c.Sha}, {"node_id", $"C_{c.Sha}"}, {"url", $"{RepoUrl(r)}/commits/{c.Sha}"},
            {"html_url", $"{Server.BaseUri}{r.Owner}/{r.Name}/commit/{c.Sha}"}, {"comments_url", $"{RepoUrl(r)}/commits/{c.Sha}/comments"},
            {"commit", inner}, {"author", Nothing}, {"committer", Nothing},
            {"parents", New JsonArray(c.Parents.Select(Function(p) CType(New JsonObject From {{"sha", p.Sha}, {"url", $"{RepoUrl(r)}/commits/{p.Sha}"}}, JsonNode)).ToArray)}}
    End Function

    Private Shared Function ModeText(mode As Mode) As String
        Return Convert.ToString(CInt(mode), 8).PadLeft(6, "0"c)
    End Function

    Private Function TreeJson(r As RepoState, tree As Tree, recursive As Boolean) As JsonObject
        Dim items As New JsonArray
        AddTreeItems(r, tree, "", recursive, items)
        Return New JsonObject From {{"sha", tree.Sha}, {"url", $"{RepoUrl(r)}/git/trees/{tree.Sha}"}, {"tree", items}, {"truncated", False}}
    End Function

    Private Sub AddTreeItems(r As RepoState, tree As Tree, prefix As String, recursive As Boolean, items As JsonArray)
        For Each e In tree
            Dim type = If(e.TargetType = TreeEntryTargetType.Tree, "tree", If(e.TargetType = TreeEntryTargetType.Blob, "blob", "commit"))
            Dim item As New JsonObject From {{"path", prefix & e.Name}, {"mode", ModeText(e.Mode)}, {"type", type}, {"sha", e.Target.Sha},
                                             {"url", $"{RepoUrl(r)}/git/{type}s/{e.Target.Sha}"}}
            If type = "blob" Then item("size") = DirectCast(e.Target, Blob).Size
            items.Add(item)
            If recursive AndAlso type = "tree" Then AddTreeItems(r, DirectCast(e.Target, Tree), prefix & e.Name & "/", True, items)
        Next
    End Sub

    Private Function HandleGitData(req As LocalRequest, r As RepoState, git As Repository, s As String()) As LocalResponse
        If s.Length = 0 Then Return LocalResponse.NotFound
        Dim body = If(req.Method = "POST" OrElse req.Method = "PATCH", req.Json, Nothing)
        Select Case s(0)
            Case "blobs"
                If req.Method = "POST" Then
                    Dim bytes = If(CStr(body("encoding")) = "base64", Convert.FromBase64String(CStr(body("content"))), Encoding.UTF8.GetBytes(CStr(body("content"))))
                    Dim blob = git.ObjectDatabase.CreateBlob(New MemoryStream(bytes))
                    Return LocalResponse.FromJson(New JsonObject From {{"sha", blob.Sha}, {"url", $"{RepoUrl(r)}/git/blobs/{blob.Sha}"}}, 201)
                End If
                Dim found = TryCast(If(s.Length > 1, git.Lookup(s(1)), Nothing), Blob)
                If found Is Nothing Then Return LocalResponse.NotFound
                Using stream = found.GetContentStream, ms As New MemoryStream
                    stream.CopyTo(ms)
                    Return LocalResponse.FromJson(New JsonObject From {
                        {"sha", found.Sha}, {"node_id", $"B_{found.Sha}"}, {"size", found.Size}, {"url", $"{RepoUrl(r)}/git/blobs/{found.Sha}"},
                        {"content", Convert.ToBase64String(ms.ToArray)}, {"encoding", "base64"}})
                End Using
            Case "trees"
                If req.Method = "POST" Then
                    Dim baseSha = CStr(body("base_tree"))
                    Dim definition = If(baseSha Is Nothing, New TreeDefinition, TreeDefinition.From(git.Lookup(Of Tree)(baseSha)))
                    For Each item In body("tree").AsArray
                        Dim path = CStr(item("path"))
                        Dim sha = CStr(item("sha"))
                        If sha Is Nothing AndAlso item("content") Is Nothing Then definition.Remove(path) : Continue For
                        Dim mode = CType(Convert.ToInt32(If(CStr(item("mode")), "100644"), 8), Mode)
                        If sha Is Nothing Then
                            definition.Add(path, git.ObjectDatabase.CreateBlob(New MemoryStream(Encoding.UTF8.GetBytes(CStr(item("content"))))), mode)
                        ElseIf CStr(item("type")) = "tree" Then
                            definition.Add(path, git.Lookup(Of Tree)(sha))
                        Else
                            definition.Add(path, git.Lookup(Of Blob)(sha), mode)
                        End If
                    Next
                    Return LocalResponse.FromJson(TreeJson(r, git.ObjectDatabase.CreateTree(definition), False), 201)
                End If
                If s.Length < 2 Then Return LocalResponse.NotFound
                Dim tree = TryCast([Try](Function() git.Lookup(s(1))), Tree)
                If tree Is Nothing Then tree = ResolveCommit(git, String.Join("/", s.Skip(1)))?.Tree
                If tree Is Nothing Then Return LocalResponse.NotFound
                Return LocalResponse.FromJson(TreeJson(r, tree, req.Query("recursive") IsNot Nothing))
            Case "commits"
                If req.Method = "POST" Then
                    Dim author = If(body("author") Is Nothing, New Signature(Login, $"{Login}@localhost", DateTimeOffset.Now),
                                    New Signature(CStr(body("author")("name")), CStr(body("author")("email")), DateTimeOffset.Now))
                    Dim parents = body("parents").AsArray.Select(Function(p) git.Lookup(Of Commit)(CStr(p))).ToList
                    Dim created = git.ObjectDatabase.CreateCommit(author, author, CStr(body("message")), git.Lookup(Of Tree)(CStr(body("tree"))), parents, False)
                    Return LocalResponse.FromJson(CommitJson(r, created), 201)
                End If
                Dim c = If(s.Length > 1, TryCast([Try](Function() git.Lookup(s(1))), Commit), Nothing)
                Return If(c Is Nothing, LocalResponse.NotFound, LocalResponse.FromJson(CommitJson(r, c)))
            Case "refs", "ref"
                Dim name = "refs/" & String.Join("/", s.Skip(1))
                If req.Method = "POST" AndAlso s.Length = 1 Then
                    name = CStr(body("ref"))
                    If git.Refs(name) IsNot Nothing Then Return LocalResponse.Error(422, "Reference already exists")
                    git.Refs.Add(name, New ObjectId(CStr(body("sha"))))
                    Return LocalResponse.FromJson(RefJson(r, git.Refs(name)), 201)
                End If
                If git.Refs(name) Is Nothing Then Return LocalResponse.NotFound
                If req.Method = "PATCH" Then
                    Dim target = git.Lookup(Of Commit)(CStr(body("sha")))
                    If target Is Nothing Then Return LocalResponse.Error(422, "Object does not exist")
                    Dim current = git.Lookup(Of Commit)(git.Refs(name).TargetIdentifier)
                    Dim forced = body("force") IsNot Nothing AndAlso CBool(body("force").GetValue(Of Boolean))
                    If Not forced AndAlso git.ObjectDatabase.FindMergeBase(current, target)?.Sha <> current.Sha Then
                        Return LocalResponse.Error(422, "Update is not a fast forward")
                    End If
                    git.Refs.UpdateTarget(git.Refs(name), target.Id, "local replacement: update ref")
                ElseIf req.Method = "DELETE" Then
                    git.Refs.Remove(name)
                    Return LocalResponse.NoContent
                End If
                Return LocalResponse.FromJson(RefJson(r, git.Refs(name)))
        End Select
        Return LocalResponse.NotFound
    End Function

    Private Shared Function [Try](Of T)(f As Func(Of T)) As T
        Try
            Return f()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function RefJson(r As RepoState, reference As Reference) As JsonObject
        Dim sha = reference.ResolveToDirectReference.TargetIdentifier
        Return New JsonObject From {{"ref", reference.CanonicalName}, {"node_id", $"REF_{reference.CanonicalName}"},
            {"url", $"{RepoUrl(r)}/git/{reference.CanonicalName}"},
            {"object", New JsonObject From {{"type", "commit"}, {"sha", sha}, {"url", $"{RepoUrl(r)}/git/commits/{sha}"}}}}
    End Function
#End Region

#Region "Contents"
    Private Function ContentJson(r As RepoState, path As String, entry As TreeEntry, branch As String, withContent As Boolean) As JsonObject
        Dim isFile = entry.TargetType = TreeEntryTargetType.Blob
        Dim result As New JsonObject From {
            {"type", If(isFile, "file", "dir")}, {"name", entry.Name}, {"path", path}, {"sha", entry.Target.Sha},
            {"size", If(isFile, DirectCast(entry.Target, Blob).Size, 0)},
            {"url", $"{RepoUrl(r)}/contents/{path}?ref={branch}"}, {"git_url", $"{RepoUrl(r)}/git/{If(isFile, "blobs", "trees")}/{entry.Target.Sha}"},
            {"html_url", $"{Server.BaseUri}{r.Owner}/{r.Name}/blob/{branch}/{path}"},
            {"download_url", If(isFile, $"{Server.BaseUri}{r.Owner}/{r.Name}/raw/{branch}/{path}", Nothing)}}
        If isFile AndAlso withContent Then
            Using stream = DirectCast(entry.Target, Blob).GetContentStream, ms As New MemoryStream
                stream.CopyTo(ms)
                result("content") = Convert.ToBase64String(ms.ToArray)
                result("encoding") = "base64"
            End Using
        End If
        Return result
    End Function

    Private Function HandleContents(req As LocalRequest, r As RepoState, git As Repository, path As String) As LocalResponse
        path = Uri.UnescapeDataString(path).Trim("/"c)
        If req.Method = "GET" Then
            Dim branch = If(req.Query("ref"), git.Head.FriendlyName)
            Dim c = ResolveCommit(git, branch)
            If c Is Nothing Then Return LocalResponse.NotFound
            If path = "" Then Return LocalResponse.FromJson(New JsonArray(c.Tree.Select(Function(e) CType(ContentJson(r, e.Name, e, branch, False), JsonNode)).ToArray))
            Dim entry = c(path)
            If entry Is Nothing Then Return LocalResponse.NotFound
            If entry.TargetType = TreeEntryTargetType.Tree Then
                Return LocalResponse.FromJson(New JsonArray(DirectCast(entry.Target, Tree).Select(Function(e) CType(ContentJson(r, $"{path}/{e.Name}", e, branch, False), JsonNode)).ToArray))
            End If
            If If(req.Headers("Accept"), "").Contains(".raw") Then
                Using stream = DirectCast(entry.Target, Blob).GetContentStream, ms As New MemoryStream
                    stream.CopyTo(ms)
                    Return New LocalResponse With {.ContentType = "application/octet-stream", .Body = ms.ToArray}
                End Using
            End If
            Return LocalResponse.FromJson(ContentJson(r, path, entry, branch, True))
        End If
        ' PUT (create or update) and DELETE: one commit on the branch.
        Dim body = req.Json
        Dim branchName = If(CStr(body("branch")), git.Head.FriendlyName)
        Dim tip = ResolveCommit(git, branchName)
        Dim existing = tip?(path)
        Dim givenSha = CStr(body("sha"))
        If req.Method = "PUT" AndAlso existing IsNot Nothing AndAlso givenSha Is Nothing Then Return LocalResponse.Error(422, "Invalid request. ""sha"" wasn't supplied.")
        If existing IsNot Nothing AndAlso givenSha IsNot Nothing AndAlso existing.Target.Sha <> givenSha Then Return LocalResponse.Error(409, $"{path} does not match {givenSha}")
        If req.Method = "DELETE" AndAlso existing Is Nothing Then Return LocalResponse.NotFound
        Dim definition = If(tip Is Nothing, New TreeDefinition, TreeDefinition.From(tip))
        If req.Method = "DELETE" Then
            definition.Remove(path)
        Else
            definition.Add(path, git.ObjectDatabase.CreateBlob(New MemoryStream(Convert.FromBase64String(CStr(body("content"))))), Mode.NonExecutableFile)
        End If
        ' An author object in the body is ignored, so author and committer are always the same
        ' signature. GitHub records a given author separately.
        Dim who = If(body("committer") Is Nothing, New Signature(Login, $"{Login}@localhost", DateTimeOffset.Now),
                     New Signature(CStr(body("committer")("name")), CStr(body("committer")("email")), DateTimeOffset.Now))
        Dim parents = If(tip Is Nothing, New List(Of Commit), New List(Of Commit) From {tip})
        Dim created = git.ObjectDatabase.CreateCommit(who, who, CStr(body("message")), git.ObjectDatabase.CreateTree(definition), parents, False)
        Dim refName = $"refs/heads/{branchName}"
        ' A branch that does not exist yet is created from this commit. GitHub instead refuses a
        ' contents write to an unknown branch.
        If git.Refs(refName) Is Nothing Then git.Refs.Add(refName, created.Id) Else git.Refs.UpdateTarget(git.Refs(refName), created.Id, "local replacement: contents")
        Dim content = If(req.Method = "DELETE", Nothing, ContentJson(r, path, created(path), branchName, False))
        Return LocalResponse.FromJson(New JsonObject From {{"content", content}, {"commit", CommitJson(r, created)}}, If(existing Is Nothing, 201, 200))
    End Function
#End Region

#Region "Issues"
    Private Function LabelFor(r As RepoState, name As String) As JsonObject
        Dim label = r.Labels.FirstOrDefault(Function(l) String.Equals(CStr(l("name")), name, StringComparison.OrdinalIgnoreCase))
        If label Is Nothing Then
            Dim id = NextId()
            label = New JsonObject From {{"id", id}, {"node_id", $"LA_{id}"}, {"url", $"{RepoUrl(r)}/labels/{Uri.EscapeDataString(name)}"},
                                         {"name", name}, {"color", "ededed"}, {"default", False}, {"description", Nothing}}
            r.Labels.Add(label)
        End If
        Return label
    End Function

    Private Sub ApplyIssueChanges(r As RepoState, issue As JsonObject, body As JsonNode)
        If body("title") IsNot Nothing Then issue("title") = CStr(body("title"))
        If body("body") IsNot Nothing Then issue("body") = CStr(body("body"))
        If body("labels") IsNot Nothing Then
            issue("labels") = New JsonArray(body("labels").AsArray.Select(Function(l) LabelFor(r, If(TypeOf l Is JsonObject, CStr(l("name")), CStr(l))).DeepClone).ToArray)
        End If
        Dim assignees = If(body("assignees")?.AsArray.Select(Function(a) CStr(a)).ToList,
                           If(body("assignee") Is Nothing, Nothing, New List(Of String) From {CStr(body("assignee"))}))
        If assignees IsNot Nothing Then
            issue("assignees") = New JsonArray(assignees.Where(Function(a) a IsNot Nothing).Select(Function(a) CType(UserJson(a), JsonNode)).ToArray)
            issue("assignee") = If(assignees.FirstOrDefault Is Nothing, Nothing, UserJson(assignees.First))
        End If
        If body("state") IsNot Nothing AndAlso CStr(body("state")) <> CStr(issue("state")) Then
            issue("state") = CStr(body("state"))
            issue("closed_at") = If(CStr(body("state")) = "closed", Stamp(DateTimeOffset.UtcNow), Nothing)
            issue("closed_by") = If(CStr(body("state")) = "closed", UserJson(Login), Nothing)
        End If
        issue("updated_at") = Stamp(DateTimeOffset.UtcNow)
    End Sub

    Private Function HandleIssues(req As LocalRequest, r As RepoState, s As String()) As LocalResponse
        If s.Length = 0 Then
            If req.Method = "POST" Then
                Dim number = r.Issues.Count + 1
                Dim id = NextId()
                Dim now = Stamp(DateTimeOffset.UtcNow)
                Dim issue As New JsonObject From {
                    {"id", id}, {"node_id", $"I_{id}"}, {"url", $"{RepoUrl(r)}/issues/{number}"}, {"repository_url", RepoUrl(r)},
                    {"comments_url", $"{RepoUrl(r)}/issues/{number}/comments"}, {"html_url", $"{Server.BaseUri}{r.Owner}/{r.Name}/issues/{number}"},
                    {"number", number}, {"state", "open"}, {"title", Nothing}, {"body", Nothing}, {"user", UserJson(Login)},
                    {"labels", New JsonArray}, {"assignee", Nothing}, {"assignees", New JsonArray}, {"milestone", Nothing}, {"locked", False},
                    {"comments", 0}, {"created_at", now}, {"updated_at", now}, {"closed_at", Nothing}, {"closed_by", Nothing},
                    {"author_association", "OWNER"}}
                ApplyIssueChanges(r, issue, req.Json)
                r.Issues.Add(issue)
                r.Comments(number) = New List(Of JsonObject)
                Return LocalResponse.FromJson(issue.DeepClone, 201)
            End If
            Dim state = If(req.Query("state"), "open")
            Dim labels = req.Query("labels")?.Split(","c)
            Dim list = r.Issues.Where(Function(i) state = "all" OrElse CStr(i("state")) = state).
                Where(Function(i) labels Is Nothing OrElse labels.All(Function(l) i("labels").AsArray.Any(Function(x) CStr(x("name")) = l))).
                OrderByDescending(Function(i) CInt(i("number")))
            If req.Query("direction") = "asc" Then list = list.OrderBy(Function(i) CInt(i("number")))
            Return LocalResponse.FromJson(New JsonArray(list.Select(Function(i) i.DeepClone).ToArray))
        End If
        Dim found = r.Issues.FirstOrDefault(Function(i) i("number").ToString = s(0))
        If found Is Nothing Then Return LocalResponse.NotFound
        Dim n = CInt(found("number"))
        If s.Length = 1 Then
            If req.Method = "PATCH" Then ApplyIssueChanges(r, found, req.Json)
            Return LocalResponse.FromJson(found.DeepClone)
        End If
        If s(1) = "comments" Then
            If req.Method = "POST" Then
                Dim id = NextId()
                Dim now = Stamp(DateTimeOffset.UtcNow)
                Dim comment As New JsonObject From {
                    {"id", id}, {"node_id", $"IC_{id}"}, {"url", $"{RepoUrl(r)}/issues/comments/{id}"},
                    {"html_url", $"{Server.BaseUri}{r.Owner}/{r.Name}/issues/{n}#issuecomment-{id}"}, {"issue_url", $"{RepoUrl(r)}/issues/{n}"},
                    {"body", CStr(req.Json()("body"))}, {"user", UserJson(Login)}, {"created_at", now}, {"updated_at", now},
                    {"author_association", "OWNER"}}
                r.Comments(n).Add(comment)
                found("comments") = r.Comments(n).Count
                found("updated_at") = now
                Return LocalResponse.FromJson(comment.DeepClone, 201)
            End If
            Return LocalResponse.FromJson(New JsonArray(r.Comments(n).Select(Function(c) c.DeepClone).ToArray))
        End If
        If s(1) = "labels" Then Return LocalResponse.FromJson(found("labels").DeepClone)
        Return LocalResponse.NotFound
    End Function
#End Region

#Region "Custom properties, gists, GraphQL"
    Private Function CustomProperties(req As LocalRequest, org As String) As LocalResponse
        Dim orgRepos = Repos.Values.Where(Function(r) String.Equals(r.Owner, org, StringComparison.OrdinalIgnoreCase)).ToList
        If req.Method = "PATCH" Then
            Dim body = req.Json
            Dim names = body("repository_names").AsArray.Select(Function(n) CStr(n)).ToList
            For Each r In orgRepos.Where(Function(x) names.Contains(x.Name))
                For Each p In body("properties").AsArray
                    Dim existing = r.Properties.FirstOrDefault(Function(x) CStr(x("property_name")) = CStr(p("property_name")))
                    If existing IsNot Nothing Then r.Properties.Remove(existing)
                    If p("value") IsNot Nothing Then r.Properties.Add(p.DeepClone)
                Next
            Next
            Return LocalResponse.NoContent
        End If
        Return LocalResponse.FromJson(New JsonArray(orgRepos.Select(Function(r) CType(New JsonObject From {
            {"repository_id", r.Id}, {"repository_name", r.Name}, {"repository_full_name", $"{r.Owner}/{r.Name}"},
            {"properties", r.Properties.DeepClone}}, JsonNode)).ToArray))
    End Function

    Private Function GistJson(g As JsonObject) As JsonObject
        Return g.DeepClone.AsObject
    End Function

    Private Sub ApplyGistFiles(g As JsonObject, files As JsonObject)
        If files Is Nothing Then Return
        Dim id = CStr(g("id"))
        For Each f In files.ToList
            If f.Value Is Nothing Then g("files").AsObject.Remove(f.Key) : Continue For
            Dim name = If(CStr(f.Value("filename")), f.Key)
            Dim content = If(CStr(f.Value("content")), CStr(g("files")(f.Key)?("content")))
            g("files").AsObject.Remove(f.Key)
            g("files")(name) = New JsonObject From {
                {"filename", name}, {"type", "text/plain"}, {"language", Nothing}, {"raw_url", $"{Server.BaseUri}gist/{id}/raw/{name}"},
                {"size", Encoding.UTF8.GetByteCount(content)}, {"truncated", False}, {"content", content}}
        Next
    End Sub

    Private Function HandleGists(req As LocalRequest, s As String()) As LocalResponse
        If s.Length = 1 Then
            If req.Method = "POST" Then
                Dim body = req.Json
                Dim id = Guid.NewGuid.ToString("N")
                Dim now = Stamp(DateTimeOffset.UtcNow)
                Dim g As New JsonObject From {
                    {"url", $"{Api}gists/{id}"}, {"id", id}, {"node_id", $"G_{id}"}, {"html_url", $"{Server.BaseUri}gist/{id}"},
                    {"git_pull_url", $"{Server.BaseUri}gist/{id}.git"}, {"git_push_url", $"{Server.BaseUri}gist/{id}.git"},
                    {"public", body("public") IsNot Nothing AndAlso body("public").GetValue(Of Boolean)}, {"description", CStr(body("description"))},
                    {"files", New JsonObject}, {"created_at", now}, {"updated_at", now}, {"comments", 0}, {"owner", UserJson(Login)}, {"truncated", False}}
                ' A gist with no files is accepted. GitHub rejects it with 422.
                ApplyGistFiles(g, body("files")?.AsObject)
                Gists.Add(g)
                Return LocalResponse.FromJson(GistJson(g), 201)
            End If
            Return LocalResponse.FromJson(New JsonArray(Gists.Select(Function(g) CType(GistJson(g), JsonNode)).ToArray))
        End If
        Dim found = Gists.FirstOrDefault(Function(g) CStr(g("id")) = s(1))
        If found Is Nothing Then Return LocalResponse.NotFound
        Select Case req.Method
            Case "PATCH"
                Dim body = req.Json
                If body("description") IsNot Nothing Then found("description") = CStr(body("description"))
                ApplyGistFiles(found, body("files")?.AsObject)
                found("updated_at") = Stamp(DateTimeOffset.UtcNow)
            Case "DELETE"
                Gists.Remove(found)
                Return LocalResponse.NoContent
        End Select
        Return LocalResponse.FromJson(GistJson(found))
    End Function

    ''' <summary>The one GraphQL query the program sends: a repository's discussions.</summary>
    Private Function GraphQl(req As LocalRequest) As LocalResponse
        ' No token is checked. GitHub's GraphQL API requires authentication for every query.
        Dim body = req.Json
        Dim query = CStr(body("query"))
        Dim vars = body("variables")
        If Not query.Contains("discussions") Then Return LocalResponse.FromJson(New JsonObject From {{"errors", New JsonArray(New JsonObject From {{"message", "Only repository discussions are served here."}})}})
        Dim r As RepoState = Nothing
        If Not Repos.TryGetValue($"{vars("owner")}/{vars("name")}", r) Then
            Return LocalResponse.FromJson(New JsonObject From {{"data", New JsonObject From {{"repository", Nothing}}}, {"errors", New JsonArray(New JsonObject From {{"type", "NOT_FOUND"}, {"message", "Could not resolve to a Repository."}})}})
        End If
        Dim after = If(vars("after") Is Nothing, 0, CInt(CStr(vars("after"))))
        ' The page size is always 100 and any first or last variable is ignored. The cursor is a
        ' plain decimal offset, where GitHub's cursors are opaque strings.
        Dim nodes = r.Discussions.Skip(after).Take(100).ToList
        Dim hasNext = after + nodes.Count < r.Discussions.Count
        Return LocalResponse.FromJson(New JsonObject From {{"data", New JsonObject From {{"repository", New JsonObject From {{"discussions", New JsonObject From {
            {"pageInfo", New JsonObject From {{"hasNextPage", hasNext}, {"endCursor", If(hasNext, (after + nodes.Count).ToString, Nothing)}}},
            {"nodes", New JsonArray(nodes.Select(Function(n) n.DeepClone).ToArray)}}}}}}}})
    End Function
#End Region

#Region "Git smart HTTP"
    ''' <summary>Clone/fetch (git-upload-pack) and push (git-receive-pack) over smart HTTP, through the git program.</summary>
    Private Function GitTransport(req As LocalRequest, fullName As String, rest As String) As LocalResponse
        Dim r As RepoState = Nothing
        SyncLock Lock
            If Not Repos.TryGetValue(fullName.Trim("/"c), r) Then Return LocalResponse.NotFound
        End SyncLock
        Dim service = If(rest = "info/refs", req.Query("service"), rest)
        ' Pushes through git-receive-pack are served without any authentication. GitHub requires
        ' credentials for a push.
        If service <> "git-upload-pack" AndAlso service <> "git-receive-pack" Then Return LocalResponse.Error(403, "Only smart HTTP is served.")
        Dim advertise = rest = "info/refs"
        Dim psi As New ProcessStartInfo("git", $"{service.Substring(4)} --stateless-rpc {If(advertise, "--advertise-refs ", "")}""{r.Path}""") With {
            .RedirectStandardInput = True, .RedirectStandardOutput = True, .UseShellExecute = False}
        Dim output As New MemoryStream
        If advertise Then
            Dim header = $"# service={service}" & vbLf
            Dim line = (header.Length + 4).ToString("x4") & header & "0000"
            output.Write(Encoding.ASCII.GetBytes(line))
        End If
        Using p = Process.Start(psi)
            Dim input = req.BodyBytes
            If req.Headers("Content-Encoding") = "gzip" Then
                Using gz As New Compression.GZipStream(New MemoryStream(input), Compression.CompressionMode.Decompress), ms As New MemoryStream
                    gz.CopyTo(ms)
                    input = ms.ToArray
                End Using
            End If
            Dim writing = Task.Run(Sub()
                                       p.StandardInput.BaseStream.Write(input, 0, input.Length)
                                       p.StandardInput.Close()
                                   End Sub)
            p.StandardOutput.BaseStream.CopyTo(output)
            writing.Wait()
            p.WaitForExit()
        End Using
        Dim kind = If(advertise, "advertisement", "result")
        Return New LocalResponse With {.ContentType = $"application/x-{service}-{kind}", .Body = output.ToArray}
    End Function
#End Region

End Class
