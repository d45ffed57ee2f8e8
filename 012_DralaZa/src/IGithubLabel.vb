' Maps the Labels table; a label name is unique only within its repository, the two together
' forming the key.
Imports Sydadex.Sql
<TableName(GetType(GitHubDatabase), "Labels")>
Public Interface IGithubLabel

  <PrimaryKey>
  Property Repository() As GitHubRepository

  <PrimaryKey>
  Property Label As String

  <MaxLength(200)>
  Property Url As String

  <MaxLength(200)>
  Property LabelUrlFriendly As String

  Property Color As String

End Interface
