' Describes the columns of the Issues table in GitHubDatabase, one row per issue, keyed by its
' repository together with its number.
Imports ValmeZo
Imports Sydadex.Sql
<TableName(GetType(GitHubDatabase), "Issues")>
Public Interface IGithubIssue
  <PrimaryKey>
  Property Repository As GitHubRepository
  <PrimaryKey>
  Property Number As Integer
  Property IsOpen As Boolean
  <MaxLength(200)>
  Property Title As String
  <MaxLength(200)>
  Property TitleUrlFriendly As String
  ''' <summary>
  ''' MaxLength is given without a size here, unlike the 200-character title columns.
  ''' </summary>
  <MaxLength>
  Property Body As String
  Property Id As Long
  Property CreatedAt As DateTime
  Property UpdatedAt As DateTime?
  Property ClosedAt As DateTime?
  Property ClosedBy As String
  Property CommentsUrl As String
  Property Comments As Integer
  Property EventsUrl As String
  Property HtmlUrl As String
  Property Locked As Boolean
  Property IssueState As String
  Property Url As String
End Interface
