' Maps the Repositories table, keyed by owner and repository name rather than by the numeric Id,
' which is marked Null.
Imports Sydadex.Sql
<TableName(GetType(GitHubDatabase), "Repositories")>
Public Interface IGithubRepository

  <PrimaryKey>
  Property Owner As String
  <PrimaryKey>
  Property RepositoryName As String
  <Null>
  Property Id As Long
  Property GitUrl As String
  Property FullName As String
  Property Description As String
  Property DefaultBranch As String
  ''' <summary>
  ''' Among the dates, only CreatedAt and PushedAt are nullable.
  ''' </summary>
  Property CreatedAt As DateTime?
  Property PushedAt As DateTime?
  Property UpdatedAt As DateTime
  Property Url As String
  Property SubscribersCount As Integer
  Property StargazersCount As Integer
  Property Size As Long
  ''' <summary>
  ''' Brackets are needed because Private is a Visual Basic keyword.
  ''' </summary>
  Property [Private] As Boolean
  Property HasDownloads As Boolean
  Property HasIssues As Boolean
  Property HasPages As Boolean
  Property HasWiki As Boolean
  Property Homepage As String
  Property HtmlUrl As String


End Interface
