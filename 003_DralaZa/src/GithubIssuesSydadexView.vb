' Reads the issues of one GitHub repository through Octokit into a DataTable, one row per issue.
' IndividualTable requests issues in every state, caps them with Limit and stops at the first one
' updated before Since. It writes start, interruption and count messages to the engine context.
' The row constructor copies settings from a DataRow, falling back to a parent view.
Imports ValmeZo
Imports Sydadex.Sql
Imports Octokit

<Name("Github$Issues")>
Public Class GithubIssuesSydadexView
  Inherits GithubSydadexView
  Implements CloudSydadexView

  Public Const ViewName = "github.issues"
  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

  Public Property IncludeBody As Boolean = False
  Public Property Limit As Integer = Integer.MaxValue
  Public Property Since As Date?

  Sub New()
  End Sub

  Sub New(parent As GithubIssuesSydadexView, row As DataRow)
    RepositoryOwner = row.GetValueIfExistsColumn(NameOf(RepositoryOwner), parent.RepositoryOwner)
    RepositoryName = row.GetValueIfExistsColumn(NameOf(RepositoryName), parent.RepositoryName)
    IncludeBody = row.GetValueIfExistsColumn(NameOf(IncludeBody), parent.IncludeBody)
    Limit = row.GetValueIfExistsColumn(Of Integer?)(NameOf(Limit), parent.Limit).Value
    Since = row.GetValueIfExistsColumn(NameOf(Since), parent.Since)
    ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), parent.ParallelExecution)
    MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), parent.MaxDegreeOfParallelism)
  End Sub

  Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
    Dim list As New List(Of Dictionary(Of String, Object))
    Dim repo = Repository()
    context.EngineContext?.WriteText(String.Format(ValmeZo.Language.Literals.GettingIssuesOfParameterParenthesesWithOctokit, repo.FullName))

    ' ItemStateFilter.All asks for open and closed issues alike; Take(Limit) caps how many are
    ' looked at before the Since test.
    For Each issue In repo.GetIssues(ItemStateFilter.All).Take(Limit)
      ' The cutoff uses UpdatedDate. Reaching an older issue logs its number and date and ends the
      ' loop, dropping any issues that follow it.
      If Since IsNot Nothing AndAlso issue.UpdatedDate < Since Then
        context.EngineContext?.WriteText(String.Format(ValmeZo.Language.Literals.TheExtractionIsInterruptedTheUpdateForIssueHashtagParameterIsOldParameterBetweenParentheses, issue.Number, issue.UpdatedDate))
        Exit For
      End If

      ' Title is cut to its first 100 characters, labels become one comma-joined string, and State
      ' is stored as text.
      list.Add(New Dictionary(Of String, Object) From {
               {"RepositoryOwner", repo.RepositoryOwner},
               {"RepositoryName", repo.RepositoryName},
               {"IssueNumber", issue.Number},
               {"Id", issue.Id},
               {"Title", issue.Title.Left(100)},
               {"User", issue.User.Login},
               {"Comments", issue.Comments},
               {"Labels", issue.Labels.Select(Function(l) l.Name).JoinComma},
               {"CreatedAt", issue.CreatedAt},
               {"UpdatedAt", issue.UpdatedAt},
               {"Locked", issue.Locked},
               {"State", issue.State.ToString},
               {"Url", issue.HtmlUrl}})
      If IncludeBody Then
        list.Last.Add("Body", issue.Body)
      End If
    Next

    ' The count is the number of rows kept, so it excludes issues cut off by Since.
    context.EngineContext?.WriteText(String.Format(ValmeZo.Language.Literals.ObtainedParameterIssues, list.Count))

    Return list.ToDataTable
  End Function

End Class
