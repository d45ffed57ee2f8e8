Imports Sydadex.Sql
''' <summary>
''' Carries just the owner and repository name that key a repository.
''' </summary>
Public Interface IGithubRepositoryId
  Property Owner As String
  Property RepositoryName As String
End Interface
