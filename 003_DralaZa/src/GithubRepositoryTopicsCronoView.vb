' Lists repository topics from GitHub as one row per topic, holding the repository owner,
' repository name and topic. The Octokit client is built from the view's token. Either the
' configured repository or every repository the client returns is read, with one progress line per
' repository.
Imports ValmeZo
Imports Sydadex.Sql

<Name("Github$repository_topics")>
Public Class GithubRepositoryTopicsCronoView
    Inherits GithubCronoView
    Implements CloudCronoView

    Public Shadows Const ViewName As String = "github.repository_topics"
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Per-row copy: the owner, name and parallel settings come from the row's columns, with the
    ''' parent's values passed as the fallback.
    ''' </summary>
    Public Sub New(parent As GithubRepositoryTopicsCronoView, row As DataRow)
        Me.RepositoryOwner = row.GetValueIfExistsColumn(Of String)(NameOf(RepositoryOwner), parent.RepositoryOwner)
        Me.RepositoryName = row.GetValueIfExistsColumn(Of String)(NameOf(RepositoryName), parent.RepositoryName)
        Me.ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), parent.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), parent.MaxDegreeOfParallelism)
    End Sub

    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
        Dim client = Me.GithubToken.OctokitClient
        Dim result As New List(Of Dictionary(Of String, Object))
        For Each repo In Me.Repos(client)
            context.EngineContext?.WriteText(String.Format(ValmeZo.Language.Literals.TheTopicsFromParameterAreRead, repo.FullName))
            ' A repository without topics adds no rows.
            For Each topic In client.GetTopics(repo)
                result.Add(New Dictionary(Of String, Object) From {
                        {NameOf(GithubCronoView.RepositoryOwner), repo.Owner.Login},
                        {NameOf(GithubCronoView.RepositoryName), repo.Name},
                        {"Topic", topic}
                    })
            Next
        Next
        Return result.ToDataTable
    End Function

    Private Function Repos(client As Octokit.GitHubClient) As IEnumerable(Of Octokit.Repository)
        ' A configured repository limits the read to that one repository; otherwise all
        ' repositories from the client are used.
        If Me.Repository() IsNot Nothing Then
            Return {Me.Repository().OctokitRepository}
        End If
        Return client.GetAllRepositories
    End Function
End Class
