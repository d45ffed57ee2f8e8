' Wraps one GitHub repository for the views that read it, and for these members the owner, name
' and token must already be set. Issues, comments, branches, commits and trees come through
' Octokit, each call waiting synchronously on its task. Discussions come from the GraphQL
' endpoint, fetched page by page with a cursor. The local bare mirror is cloned once into the
' directory the database gives for FullName, then updated with the token on every request. The
' plain result classes at the end hold what these calls return.
Imports System.Net.Http
Imports System.Text.Json
Imports Octokit
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A GitHub repository: the stored entity (GitHubDatabase) and, built with a token, the wrapper the
''' github.* views read through (Octokit, the GraphQL API and the local bare mirror).
''' </summary>
Partial Public Class GitHubRepository

    ''' <summary>
    ''' Only the three-argument constructor sets the token. Instances built otherwise have none, and
    ''' Client would use Nothing.
    ''' </summary>
    Private ReadOnly Token As IGitHubToken

    Public Sub New(owner As String, name As String, token As IGitHubToken)
        Me.New(owner, name)
        Me.Token = token
        ' FullName "owner/name" is the key GetUpdatedBareRepository uses to find and clone the
        ' mirror.
        Me.FullName = $"{owner}/{name}"
    End Sub

    Public ReadOnly Property RepositoryOwner As String
        Get
            Return Owner
        End Get
    End Property

    Private ReadOnly Property Client As Octokit.GitHubClient
        Get
            Return Token.OctokitClient
        End Get
    End Property

    Private _OctokitRepository As Octokit.Repository
    Public ReadOnly Property OctokitRepository As Octokit.Repository
        Get
            ' Fetched on first read and kept for the life of the instance; later changes on GitHub
            ' are not seen.
            If _OctokitRepository Is Nothing Then _OctokitRepository = Client.Repository.Get(Owner, RepositoryName).GetAwaiter.GetResult
            Return _OctokitRepository
        End Get
    End Property

    Public Function OctoBranches() As IReadOnlyList(Of Branch)
        Return Client.Repository.Branch.GetAll(Owner, RepositoryName).GetAwaiter.GetResult
    End Function

    ''' <summary>Issues (pull requests left out), most recently updated first.</summary>
    Public Function GetIssues(state As ItemStateFilter) As IEnumerable(Of Issue)
        Dim req As New RepositoryIssueRequest With {.State = state, .SortProperty = IssueSort.Updated, .SortDirection = SortDirection.Descending}
        ' The issues endpoint also returns pull requests, which are recognized by a non-empty
        ' PullRequest and dropped.
        Return Client.Issue.GetAllForRepository(Owner, RepositoryName, req).GetAwaiter.GetResult.Where(Function(i) i.PullRequest Is Nothing)
    End Function

    Public Function GetIssue(number As Integer) As Issue
        Return Client.Issue.Get(Owner, RepositoryName, number).GetAwaiter.GetResult
    End Function

    Public Function GetComments(issue As Issue) As IEnumerable(Of GithubComment)
        Return Client.Issue.Comment.GetAllForIssue(Owner, RepositoryName, issue.Number).GetAwaiter.GetResult.
            Select(Function(c) New GithubComment With {
                .CommentId = c.Id, .IssueId = issue.Id, .Author = c.User?.Login,
                .[Date] = If(c.UpdatedAt, c.CreatedAt).DateTime, .CreationDate = c.CreatedAt.DateTime,
                .UpdatedDate = c.UpdatedAt?.DateTime, .BodyText = c.Body, .Url = c.HtmlUrl}).ToList
    End Function

    ''' <summary>Discussions are served by the GraphQL API only (base address of Octokit's client + graphql).</summary>
    Public Function GetDiscussions() As IEnumerable(Of GithubDiscussion)
        Const query As String = "query($owner:String!,$name:String!,$after:String){repository(owner:$owner,name:$name){discussions(first:100,after:$after){pageInfo{hasNextPage endCursor} nodes{number id title body createdAt updatedAt closed url category{id name}}}}}"
        Dim result As New List(Of GithubDiscussion)
        Dim after As String = Nothing
        Using http As New HttpClient
            http.DefaultRequestHeaders.UserAgent.ParseAdd("DralaZa")
            ' Token?.Token lets a missing token through as a Nothing credential instead of failing
            ' here.
            http.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", Token?.Token)
            Do
                Dim body = JsonSerializer.Serialize(New With {.query = query, .variables = New With {.owner = Owner, .name = RepositoryName, .after = after}})
                Dim resp = http.PostAsync(New Uri(Client.Connection.BaseAddress, "graphql"), New StringContent(body, Text.Encoding.UTF8, "application/json")).GetAwaiter.GetResult
                ' A non-success status throws before the body is parsed.
                resp.EnsureSuccessStatusCode()
                Dim discussions = JsonDocument.Parse(resp.Content.ReadAsStringAsync.GetAwaiter.GetResult).RootElement.
                    GetProperty("data").GetProperty("repository").GetProperty("discussions")
                For Each node In discussions.GetProperty("nodes").EnumerateArray
                    result.Add(New GithubDiscussion With {
                        .Number = node.GetProperty("number").GetInt32, .Id = node.GetProperty("id").GetString,
                        .Title = node.GetProperty("title").GetString, .Body = node.GetProperty("body").GetString,
                        .CreationDate = node.GetProperty("createdAt").GetDateTime, .UpdatedDate = node.GetProperty("updatedAt").GetDateTime,
                        .IsClosed = node.GetProperty("closed").GetBoolean, .Url = node.GetProperty("url").GetString,
                        .Category = New GithubDiscussionCategory With {.Id = node.GetProperty("category").GetProperty("id").GetString,
                                                                        .Name = node.GetProperty("category").GetProperty("name").GetString}})
                Next
                Dim pageInfo = discussions.GetProperty("pageInfo")
                ' Each page holds up to 100 discussions. The end cursor of a page becomes $after
                ' for the next request, and Nothing when hasNextPage is false, which ends the
                ' loop.
                after = If(pageInfo.GetProperty("hasNextPage").GetBoolean, pageInfo.GetProperty("endCursor").GetString, Nothing)
            Loop While after IsNot Nothing
        End Using
        Return result
    End Function

    ''' <summary>Commits of the default branch through the API, newest first.</summary>
    Public Function AllCronodoroCommits() As IEnumerable(Of CronodoroCommit)
        Return Client.Repository.Commit.GetAll(Owner, RepositoryName).GetAwaiter.GetResult.Select(Function(c) New CronodoroCommit(c)).ToList
    End Function

    ''' <summary>Items of a tree (or of a commit's tree), recursively, through the API.</summary>
    Public Function GetTreeItems(sha As String) As IEnumerable(Of CronodoroTreeItem)
        Return Client.Git.Tree.GetRecursive(Owner, RepositoryName, sha).GetAwaiter.GetResult.Tree.
            Select(Function(t) New CronodoroTreeItem With {
                .Name = t.Path.Split("/"c).Last, .Path = t.Path, .Size = If(t.Type.Value = TreeType.Blob, CType(t.Size, Long?), Nothing),
                .Blob = t.Sha, .Mode = t.Mode}).ToList
    End Function

    ''' <summary>The local bare mirror of the repository, cloned the first time and fetched every time.</summary>
    Public Function GetUpdatedBareRepository(engine As EngineContext) As CronodoroRepo
        Dim dir = CronodoroDb.GetLocalRepositoryDirectory(FullName)
        ' The clone happens only when the local directory is missing. The Update that follows runs
        ' on every call, so a fresh clone is also fetched once right away.
        If Not dir.Exists Then Call New OctokitRepository(FullName, Token).Mirror(CronodoroDb.BaseMirrorDirectory)
        Dim repo As New CronodoroRepo(dir)
        repo.Update(Token)
        Return repo
    End Function

End Class

''' <summary>
''' One issue comment as GetComments flattens it, with IssueId linking back to the issue.
''' </summary>
Public Class GithubComment
    Public Property CommentId As Long
    Public Property IssueId As Long
    Public Property Author As String
    Public Property [Date] As Date
    Public Property CreationDate As Date
    Public Property UpdatedDate As Date?
    Public Property BodyText As String
    Public Property Url As String
End Class

''' <summary>
''' One discussion as GetDiscussions reads it from a GraphQL node.
''' </summary>
Public Class GithubDiscussion
    Public Property Number As Integer
    Public Property Id As String
    Public Property Category As GithubDiscussionCategory
    Public Property Title As String
    Public Property Body As String
    Public Property CreationDate As Date
    Public Property UpdatedDate As Date
    Public Property IsClosed As Boolean
    Public Property Url As String
End Class

Public Class GithubDiscussionCategory
    Public Property Id As String
    Public Property Name As String
End Class

''' <summary>The github.* views with a repository, under their newer name.</summary>
Public MustInherit Class GithubCronoView
    Inherits GithubSydadexView
End Class

''' <summary>Label of a repository, as stored by GitHubDatabase.</summary>
Public Class GithubLabel
    Inherits Entity
    Implements IGithubLabel

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Links a label name to its repository. Url, LabelUrlFriendly and Color are left for the
    ''' caller to set.
    ''' </summary>
    Public Sub New(repo As GitHubRepository, label As String)
        MyBase.New
        Me.Repository = repo
        Me.Label = label
    End Sub

    Public Property Repository As GitHubRepository Implements IGithubLabel.Repository
    Public Property Label As String Implements IGithubLabel.Label
    Public Property Url As String Implements IGithubLabel.Url
    Public Property LabelUrlFriendly As String Implements IGithubLabel.LabelUrlFriendly
    Public Property Color As String Implements IGithubLabel.Color
End Class

''' <summary>Creates GitHub issues for the lower layers.</summary>
Public Interface IGithub
    ''' <summary>
    ''' Returns the address of the issue it creates from the definition, title and body.
    ''' </summary>
    Function CreateGithubIssue(def As GithubCreateIssue, title As String, body As String) As Uri
End Interface
