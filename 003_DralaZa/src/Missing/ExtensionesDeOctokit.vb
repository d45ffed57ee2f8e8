' Builds GitHub API clients and git credential options from a token, and turns Octokit's
' asynchronous calls into blocking ones by waiting on each task with GetAwaiter.GetResult. The API
' address is resolved from the environment whenever a client is constructed. The clone, fetch and
' push options all share one credentials callback, so git transport and API calls authenticate
' with the same token. The gist helpers list the user's gists first and then read the match again
' by id.
Imports LibGit2Sharp
Imports Octokit
Imports ValmeZo

''' <summary>Octokit and LibGit2Sharp glue: clients and git options from a token, synchronous calls.</summary>
Public Module ExtensionesDeOctokit

    ''' <summary>
    ''' API address: the GITHUB_API_URL setting (a local replacement in tests), else api.github.com.
    ''' </summary>
    Public ReadOnly Property ApiBaseAddress As Uri
        Get
            Dim url = Environment.GetEnvironmentVariable("GITHUB_API_URL")
            Return New Uri(If(String.IsNullOrEmpty(url), "https://api.github.com/", url.TrimEnd("/"c) & "/"))
        End Get
    End Property

    <Runtime.CompilerServices.Extension>
    Public Function OctokitClient(token As IGitHubToken) As GitHubClient
        ' A Nothing token passes Nothing here, and the constructor then leaves the client without
        ' credentials.
        Return New GitHubClient(token?.Token)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetRepositoryByName(token As IGitHubToken, fullname As String) As OctokitRepository
        Return New OctokitRepository(fullname, token)
    End Function

    Private Function GitCredentials(token As IGitHubToken) As LibGit2Sharp.Handlers.CredentialsHandler
        ' The callback ignores the url, user and credential types it is given. Every request gets
        ' the fixed user "x-access-token" with the token as password, or an empty password when
        ' the token is Nothing.
        Return Function(url, user, types) New UsernamePasswordCredentials With {.Username = "x-access-token", .Password = If(token?.Token, "")}
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function PushOptions(token As IGitHubToken) As PushOptions
        Return New PushOptions With {.CredentialsProvider = GitCredentials(token)}
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function FetchOptions(token As IGitHubToken) As FetchOptions
        ' Prune drops remote-tracking refs whose branches no longer exist on the remote.
        Return New FetchOptions With {.CredentialsProvider = GitCredentials(token), .Prune = True}
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CloneOptions(token As IGitHubToken) As CloneOptions
        Dim options As New CloneOptions
        ' CloneOptions has its own FetchOptions instance, so the credentials must be set on it
        ' rather than through FetchOptions(token).
        options.FetchOptions.CredentialsProvider = GitCredentials(token)
        Return options
    End Function

    ''' <summary>Last update of the issue, in local time.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function UpdatedDate(issue As Issue) As Date?
        ' Nothing when the issue has no update time; the offset is converted to this machine's
        ' time zone.
        Return issue.UpdatedAt?.LocalDateTime
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetAllRepositories(client As Octokit.GitHubClient) As IReadOnlyList(Of Octokit.Repository)
        ' Blocks the calling thread; GetResult rethrows the task's own exception instead of
        ' wrapping it in an AggregateException.
        Return client.Repository.GetAllForCurrent().GetAwaiter.GetResult
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetTopics(client As Octokit.GitHubClient, repo As Octokit.Repository) As IReadOnlyList(Of String)
        Return client.Repository.GetAllTopics(repo.Owner.Login, repo.Name).GetAwaiter.GetResult.Names
    End Function

    ''' <summary>Custom property values of one repository (they are kept by its organization).</summary>
    <Runtime.CompilerServices.Extension>
    Public Function GetCustomProperties(client As Octokit.GitHubClient, repo As Octokit.Repository) As IEnumerable(Of CustomPropertyValue)
        ' One request returns the values of every repository of the owner; only the entry with
        ' this repository's id is kept, and its properties are flattened into a list.
        Return client.Organization.CustomProperty.Values.GetAll(repo.Owner.Login).GetAwaiter.GetResult.
            Where(Function(v) v.RepositoryId = repo.Id).SelectMany(Function(v) v.Properties).ToList
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CreateIssue(client As Octokit.GitHubClient, owner As String, name As String, issue As NewIssue) As Issue
        Return client.Issue.Create(owner, name, issue).GetAwaiter.GetResult
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetRepositoy(client As Octokit.GitHubClient, repo As IGithubRepositoryId) As Octokit.Repository
        Return client.Repository.Get(repo.Owner, repo.RepositoryName).GetAwaiter.GetResult
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetLabels(client As Octokit.GitHubClient, repo As IGithubRepositoryId) As IReadOnlyList(Of Label)
        Return client.Issue.Labels.GetAllForRepository(repo.Owner, repo.RepositoryName).GetAwaiter.GetResult
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetIssues(client As Octokit.GitHubClient, repo As IGithubRepositoryId) As IReadOnlyList(Of Issue)
        ' ItemStateFilter.All includes closed issues as well as open ones.
        Return client.Issue.GetAllForRepository(repo.Owner, repo.RepositoryName, New RepositoryIssueRequest With {.State = ItemStateFilter.All}).GetAwaiter.GetResult
    End Function

End Module

''' <summary>Octokit's client for a token, on the API address of the setting (see ApiBaseAddress).</summary>
Public Class GitHubClient
    Inherits Octokit.GitHubClient

    Public Sub New(token As String)
        ' The address is taken when the client is built, so a later change to GITHUB_API_URL only
        ' affects new clients.
        MyBase.New(New ProductHeaderValue("DralaZa"), ApiBaseAddress)
        ' With an empty or Nothing token no credentials are set and requests go out anonymous.
        If Not String.IsNullOrEmpty(token) Then Me.Credentials = New Octokit.Credentials(token)
    End Sub

End Class

Public Module ExtensionesDeGist

    ''' <summary>The first gist of the token's user that holds a file of that name, or Nothing.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function GetGistByFileName(client As Octokit.GitHubClient, filename As String) As Octokit.Gist
        ' Takes the first matching gist in the order GetAll returns them.
        Dim found = client.Gist.GetAll().GetAwaiter.GetResult.FirstOrDefault(Function(g) g.Files.ContainsKey(filename))
        If found Is Nothing Then Return Nothing
        ' The match is read again by id, so the result comes from a single-gist request rather
        ' than the listing.
        Return client.Gist.Get(found.Id).GetAwaiter.GetResult
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CreateGist(client As Octokit.GitHubClient, gist As NewGist) As Octokit.Gist
        Return client.Gist.Create(gist).GetAwaiter.GetResult
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function UpdateGist(client As Octokit.GitHubClient, id As String, update As GistUpdate) As Octokit.Gist
        Return client.Gist.Edit(id, update).GetAwaiter.GetResult
    End Function

End Module
