' Maps the IssueLabels table linking issues to labels, keyed by both.
Imports Sydadex.Sql
<TableName(GetType(GitHubDatabase), "IssueLabels")>
Public Interface IGithubIssueLabel
  <PrimaryKey>
  Property Issue() As GithubIssue
  <PrimaryKey>
  Property Label As GithubLabel

End Interface
