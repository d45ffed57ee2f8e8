' Creates a GitHub issue from a title, body, optional assignee and labels in the repository the
' definition names, and returns the new issue's web page as a Uri.
Imports Octokit
Imports ValmeZo
Imports Sydadex.Sql

Public Class Github
	Implements Sql.IStatic, IGithub

	Private Function CreateGithubIssue(def As GithubCreateIssue, title As String, body As String) As Uri Implements IGithub.CreateGithubIssue
		Dim newIssue As New GitHubClient(def.Token)

		Dim issue As New Octokit.NewIssue(title) With {
			.Body = body
		}

		' Without an assignee, the issue is created unassigned.
		If def.Assignee IsNot Nothing Then
			issue.Assignees.Add(def.Assignee)
		End If

		For Each l In def.Labels.EmptyIfNull()
			issue.Labels.Add(l)
		Next

		Return newIssue.CreateIssue(def.Owner, def.RepositoryName, issue).HtmlUrl.ToUri()
	End Function
End Class
