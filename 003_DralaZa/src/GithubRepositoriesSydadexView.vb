' Lists every repository yielded by the Octokit client's GetAllRepositories for the configured
' GitHub token as a DataTable. Unlike the repository-scoped views, it overrides Table and has no
' owner or name settings. It therefore returns the whole list, one row per repository with
' ownership, flags, counts, links and dates.
Imports ValmeZo
Imports Sydadex.Sql
Imports Octokit

<Name("Github$Repositories")>
Public Class GithubRepositoriesSydadexView
  Inherits DataTableCronoView
  Implements CloudSydadexView

  Public Const ViewName = "github.repositories"
  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Returns Nothing, so no predefined empty table is offered for this view.
  ''' </summary>
  Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
      Return Nothing
    End Get
  End Property

  Public Overrides Function Table(context As TranspileContext) As DataTable
    ' The configured token is cast to GitHubCredentials to reach its OctokitClient.
    Dim token = CType(Config.Common.GitHubToken, GitHubCredentials)
    Dim list As New List(Of Dictionary(Of String, Object))
    context.EngineContext?.WriteText(ValmeZo.Language.Literals.GettingRepositoryListParenthesesWithOctokit)
    Dim client = token.OctokitClient
    ' Rows follow the order GetAllRepositories yields, and none are filtered out.
    For Each repository As Octokit.Repository In client.GetAllRepositories
      list.Add(New Dictionary(Of String, Object) From {
               {"RepositoryOwner", repository.Owner.Login},
               {"RepositoryName", repository.Name},
               {"DefaultBranch", repository.DefaultBranch},
               {"FullName", repository.FullName},
               {"Private", repository.Private},
               {"Archived", repository.Archived},
               {"Size", repository.Size},
               {"HasIssues", repository.HasIssues},
               {"HasWiki", repository.HasWiki},
               {"HasDiscussions", repository.HasDiscussions},
               {"HasPages", repository.HasPages},
               {"OpenIssuesCount", repository.OpenIssuesCount},
               {"HtmlUrl", repository.HtmlUrl},
               {"Url", repository.Url},
               {"Language", repository.Language},
               {"Homepage", repository.Homepage},
               {"CreatedAt", repository.CreatedAt},
               {"UpdatedAt", repository.UpdatedAt}})
    Next

    Return list.ToDataTable
  End Function

End Class
