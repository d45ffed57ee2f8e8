' Turns the commit history of one GitHub repository into a DataTable with one row per commit.
' IndividualTable takes commits from GetCommits, which reads from a bare repository or through
' Octokit depending on UseMirror. It then trims them by Limit and Since and reports progress to
' the engine context. The row constructor builds a copy whose settings come from a DataRow,
' falling back to a parent view.
Imports ValmeZo
Imports Sydadex.Sql

<Name("Github$Commits")>
Public Class GithubCommitsSydadexView
  Inherits DataTableWithDataPropertySydadexView
  Implements CloudSydadexView
  Public Const ViewName = "github.commits"
  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

  Public Property UseMirror As Boolean
  Public Property RepositoryOwner As String
  Public Property RepositoryName As String
  ''' <summary>
  ''' Integer.MaxValue leaves the count effectively uncapped; Take(Limit) in IndividualTable applies
  ''' it.
  ''' </summary>
  Public Property Limit As Integer = Integer.MaxValue
  ''' <summary>
  ''' When set, reading stops at the first commit dated before this value.
  ''' </summary>
  Public Property Since As Date?

  Sub New()
  End Sub

  ''' <summary>
  ''' Each setting is read from the row's column of the same name when that column exists; otherwise
  ''' the parent's value is kept.
  ''' </summary>
  Sub New(parent As GithubCommitsSydadexView, row As DataRow)
    RepositoryOwner = row.GetValueIfExistsColumn(NameOf(RepositoryOwner), parent.RepositoryOwner)
    RepositoryName = row.GetValueIfExistsColumn(NameOf(RepositoryName), parent.RepositoryName)
    Limit = row.GetValueIfExistsColumn(Of Integer?)(NameOf(Limit), parent.Limit).Value
    Since = row.GetValueIfExistsColumn(NameOf(Since), parent.Since)
    UseMirror = row.GetValueIfExistsColumn(NameOf(UseMirror), parent.UseMirror)
    ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), parent.ParallelExecution)
    MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), parent.MaxDegreeOfParallelism)
  End Sub

  Protected Function GithubToken() As GitHubCredentials
    Return CType(Config.Common.GitHubToken, GitHubCredentials)
  End Function

  ''' <summary>
  ''' Built anew on each call from the current owner, name and configured GitHub token.
  ''' </summary>
  Protected Function Repository() As GithubRepository
    Return New GithubRepository(RepositoryOwner, RepositoryName, GithubToken())
  End Function

  Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
      Return Nothing
    End Get
  End Property

  Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
    Dim cont As Integer = 0
    Dim repostring = $"{RepositoryOwner}/{RepositoryName}"
    Dim list As New List(Of Dictionary(Of String, Object))
    ' Limit is applied before the Since test, so with Limit 10 at most ten commits are examined,
    ' even if all of them are newer than Since.
    For Each commit As CronodoroCommit In GetCommits(context.EngineContext).Take(Limit)
      ' Exit For rather than skipping: the first commit older than Since ends the read, and any
      ' commits after it in the sequence are dropped too.
      If Since IsNot Nothing AndAlso commit.Datetime < Since Then
        Exit For
      End If

      list.Add(New Dictionary(Of String, Object) From {
               {"RepositoryOwner", RepositoryOwner},
               {"RepositoryName", RepositoryName},
               {"Sha", commit.Sha},
               {"Author", commit.MailAddress.DisplayName},
               {"Email", commit.MailAddress.Address},
               {"Date", commit.Datetime},
               {"Tree", commit.TreeSha},
               {"Message", commit.Message},
               {"Hashtags", commit.Message.Hashtags.Join(" ")},
               {"Parents", commit.Parents}})

      cont += 1

      ' Progress is reported every 50 rows. With 120 commits, messages appear at 50 and 100, and
      ' the final line after the loop reports 120.
      If cont Mod 50 = 0 Then
        context.EngineContext?.WriteText(String.Format(Language.Literals.ReadedParameterCommitsOfParameter, cont, repostring))
      End If
    Next

    context.EngineContext?.WriteText(String.Format(Language.Literals.ReadedParameterCommitsOfParameter, cont, repostring))

    Return list.ToDataTable
  End Function

  Private Function GetCommits(context As EngineContext) As IEnumerable(Of CronodoroCommit)
    Dim repo = Repository()

    If UseMirror Then
      ' Commits come from the bare repository returned by GetUpdatedBareRepository, and no Octokit
      ' message is written on this path.
      Return repo.GetUpdatedBareRepository(context).AllCronodoroCommits
    Else
      context?.WriteText(String.Format(Language.Literals.GettingCommitsOfParameterParenthesesWithOctokit, repo.FullName))

      Return repo.AllCronodoroCommits()
    End If
  End Function

End Class
