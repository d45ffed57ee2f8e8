' Lists every repository the configured GitHub token yields as a table, one row per repository.
' Owner, name, full name and the issues flag come from the wrapper. Visibility, archive state,
' size, feature flags, URLs, language and timestamps come from its Octokit Repository object.
Imports ValmeZo
Imports Sydadex.Sql
Imports Octokit

<Name("Github$Repositories")>
Public Class GithubRepositoriesSydadexView
    Inherits DataTableCronoView

    Public Overrides Function Table(context As ISharedContext) As DataTable
        Dim api As GitHubToken = Config.Common.GitHubToken

        Dim records As New List(Of Dictionary(Of String, Object))
        For Each repo In api.AllRepositories
            ' The Octokit object supplies most columns, while HasIssues is read from the wrapper
            ' instead.
            Dim details As Repository = repo.OctokitRepository
            records.Add(New Dictionary(Of String, Object) From {
                {"RepositoryOwner", repo.RepositoryOwner},
                {"RepositoryName", repo.RepositoryName},
                {"DefaultBranch", details.DefaultBranch},
                {"FullName", repo.FullName},
                {"Private", details.Private},
                {"Archived", details.Archived},
                {"Size", details.Size},
                {"HasIssues", repo.HasIssues},
                {"HasWiki", details.HasWiki},
                {"HasDiscussions", details.HasDiscussions},
                {"HasPages", details.HasPages},
                {"OpenIssuesCount", details.OpenIssuesCount},
                {"HtmlUrl", details.HtmlUrl},
                {"Url", details.Url},
                {"Language", details.Language},
                {"Homepage", details.Homepage},
                {"CreatedAt", details.CreatedAt},
                {"UpdatedAt", details.UpdatedAt}
            })
        Next
        Return records.ToDataTable
    End Function
End Class
