' Base class for views scoped to one GitHub repository, holding its owner and name, the configured
' token and a factory for the repository object.
Imports ValmeZo
Imports Sydadex.Sql

Public MustInherit Class GithubSydadexView
  Inherits DataTableWithDataPropertySydadexView
  Implements CloudSydadexView

  Public Property RepositoryOwner As String
  Public Property RepositoryName As String

  Protected Function GithubToken() As GitHubCredentials
    Return CType(Config.Common.GitHubToken, GitHubCredentials)
  End Function

  Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
      Return Nothing
    End Get
  End Property

  Protected Function Repository() As GithubRepository
    ' Nothing is returned only when both are empty; a single empty part still builds a repository.
    If RepositoryOwner.IsNullOrEmpty AndAlso RepositoryName.IsNullOrEmpty Then Return Nothing
    Return New GithubRepository(RepositoryOwner, RepositoryName, GithubToken())
  End Function

End Class
