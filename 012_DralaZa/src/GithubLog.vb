' Reports a job's outcome to GitHub. A failed job with CreateIssue set gets an issue holding its
' exception message and saved-log info. When Token and RepositoryName are set, a gist is kept with
' two files: the project JSON, named after the repository, and log.txt. Save reads the project
' from that gist, overwrites the log, appends an event for the job and writes the project back.
Imports ValmeZo
Imports Octokit
Imports System.Text
Imports System.Security.Cryptography

Public Class GithubLog
  Implements IGithubLog

  Public Property Token As String Implements IGithubLog.Token
  Public Property Owner As String Implements IGithubLog.Owner
  Public Property RepositoryName As String Implements IGithubLog.RepositoryName
  Public Property CreateIssue As Boolean Implements IGithubLog.CreateIssue
  Public Property IssueUrl As Uri Implements IGithubLog.IssueUrl
  ''' <summary>
  ''' Set Label to Nothing to create issues without a label; Assignee likewise adds nobody while it
  ''' is Nothing.
  ''' </summary>
  Public Property Label As String = "JOB ERROR" Implements IGithubLog.Label
  Public Property Assignee As String = Nothing Implements IGithubLog.Assignee

  Private _GithubClient As GitHubClient

  Public Sub Save(job As JobAction, engine As EngineContext) Implements IGithubLog.Save
    ' Issue creation uses this local client, not the cached GithubClient, and does not depend on
    ' RepositoryName being set.
    Dim client As New GitHubClient(Token)
    If Not job.IsCompletedSuccefully AndAlso CreateIssue Then
      Dim issue As New NewIssue(job.ExceptionMessage)
      Dim txt As New StringBuilder
      txt.AppendLine("Ha ocurrido un problema durante el trabajo de carga.")
      txt.AppendLine()
      txt.AppendLine(job.ExceptionMessage)
      txt.AppendLine()
      txt.AppendLine(job.LogSavedInfo.EmptyIfNull)

      issue.Body = txt.ToString
      If Assignee IsNot Nothing Then issue.Assignees.Add(Assignee)
      If Label IsNot Nothing Then issue.Labels.Add(Label)

      Dim newIssue As Issue = client.CreateIssue(Owner, RepositoryName, issue)
      ' IssueUrl is assigned only here, so it keeps its previous value when no issue is created.
      IssueUrl = newIssue.HtmlUrl.ToUri
      job.Log.WriteLine($"Incidencia creada en Github: {IssueUrl}")
    End If

    If Token IsNot Nothing AndAlso RepositoryName IsNot Nothing Then
      ' Loading the project runs NorterenGist, which caches the gist id that SaveLog, SaveProject
      ' and the message below then read.
      Dim project = NorterenProject()
      SaveLog(job.TextLog(engine))
      project.Events.Add(New JobEvent(job))
      SaveProject(project)
      job.Log.WriteLine($"Log guardado en GIST: {GistId}")
    End If
  End Sub

  Public ReadOnly Property GithubClient As GitHubClient
    Get
      If _GithubClient Is Nothing Then
        _GithubClient = New GitHubClient(Token)
      End If
      Return _GithubClient
    End Get
  End Property

  Private ReadOnly Property ProjectFilename As String
    Get
      Return $"{RepositoryName}.json"
    End Get
  End Property
  Private ReadOnly Property TextLogFilename As String = "log.txt"
  Private _GistId As String

  Public ReadOnly Property GistId As String
    Get
      If _GistId Is Nothing Then _GistId = NorterenGist.Id
      Return _GistId
    End Get
  End Property

  Function NorterenGist() As Octokit.Gist
    Dim filename = ProjectFilename
    Dim gist = GithubClient.GetGistByFileName(filename)
    ' No gist holds the project file yet, so one is created with a project carrying only owner and
    ' repository name plus a placeholder log, so both later updates find their files.
    If gist Is Nothing Then
      Dim project = New NorterenProject With {
        .RepositoryName = RepositoryName,
        .Owner = Owner
      }
      Dim newGist As New NewGist
      newGist.Files.Add(filename, project.JsonSerialize)
      newGist.Files.Add(TextLogFilename, "...")

      gist = GithubClient.CreateGist(newGist)
    End If
    _GistId = gist.Id
    Return gist
  End Function

  Public Function NorterenProject() As NorterenProject
    ' Single throws unless exactly one gist file has the project file name; the JSON itself is
    ' downloaded from that file's raw URL.
    Return NorterenGist.Files.
    Where(Function(g) g.Key = ProjectFilename).
    Single.Value.RawUrl.ToUri.DownloadString(0).JsonDeserialize(Of NorterenProject)
  End Function

  Public Sub SaveProject(project As NorterenProject)
    ' Events are stored newest first by StartDate.
    project.Events = project.Events _
                            .OrderByDescending(Function(e) e.StartDate) _
                            .ToList
    Dim filename = ProjectFilename
    Dim gU As New GistUpdate With {.Description = $"Actualizado {filename}"}
    gU.Files.Add(filename, New GistFileUpdate With {
      .Content = project.JsonSerialize,
      .NewFileName = filename
    })

    GithubClient.UpdateGist(GistId, gU)
  End Sub

  Public Function SaveLog(textLog As String) As Uri
    Dim filename = TextLogFilename
    Dim gU As New GistUpdate With {.Description = $"Actualizado {filename}"}
    gU.Files.Add(filename, New GistFileUpdate With {
      .Content = textLog,
      .NewFileName = filename
    })
    ' Returns the raw URL of log.txt as reported in the update response.
    Dim uri = GithubClient.UpdateGist(GistId, gU).Files.
    Where(Function(g) g.Key = filename).Single.Value.RawUrl
    Return uri.ToUri
  End Function
End Class
