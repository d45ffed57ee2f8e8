' Defines entity classes for a GitHub repository, its labels, its issues and the links between
' issues and labels, plus a Database subclass that hands out repository entities. A caller gets a
' repository from GitHubDatabase.GetRepository and then calls UpdateData with a client. UpdateData
' first copies the repository's own fields, then stores every label and collects it in a local
' list, and finally stores every issue and links it to labels looked up in that list. Entities
' reach the database only through GetOrAdd, and the instance it returns is the one that gets
' filled in.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A database bound to a data source supplied by the caller; the source becomes the connection
''' right after the base constructor runs.
''' </summary>
Public Class GitHubDatabase
    Inherits Database

    Public Sub New(ds As IDataSource)
        MyBase.New
        Me.Connection = ds
    End Sub

    ''' <summary>
    ''' Builds a repository holding only owner and name, then lets GetOrAdd return the instance the
    ''' database keeps for it. Callers must use the returned object.
    ''' </summary>
    Public Function GetRepository(owner As String, name As String) As GitHubRepository
        Dim repo As New GitHubRepository(owner, name)
        Return Me.GetOrAdd(repo)
    End Function

End Class

''' <summary>
''' Issue entity. UpdateData creates it with a repository and a number, then fills the remaining
''' properties from the client's issue data.
''' </summary>
Public Class GithubIssue
    Inherits Entity
    Implements IGithubIssue

    Public Property Repository As GitHubRepository Implements IGithubIssue.Repository
    Public Property Number As Integer Implements IGithubIssue.Number
    Public Property IsOpen As Boolean Implements IGithubIssue.IsOpen
    Public Property Title As String Implements IGithubIssue.Title
    Public Property Body As String Implements IGithubIssue.Body
    Public Property CreatedAt As Date Implements IGithubIssue.CreatedAt

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Sets only the repository and number, which are the values UpdateData supplies before calling
    ''' GetOrAdd.
    ''' </summary>
    Public Sub New(repo As GitHubRepository, num As Integer)
        MyBase.New
        Me.Number = num
        Me.Repository = repo
    End Sub

#Region "Extensions"

    Public Property Id As Long Implements IGithubIssue.Id
    Public Property UpdatedAt As Date? Implements IGithubIssue.UpdatedAt
    Public Property ClosedAt As Date? Implements IGithubIssue.ClosedAt
    Public Property ClosedBy As String Implements IGithubIssue.ClosedBy
    Public Property CommentsUrl As String Implements IGithubIssue.CommentsUrl
    Public Property EventsUrl As String Implements IGithubIssue.EventsUrl
    Public Property HtmlUrl As String Implements IGithubIssue.HtmlUrl
    Public Property Locked As Boolean Implements IGithubIssue.Locked
    Public Property Url As String Implements IGithubIssue.Url
    Public Property Comments As Integer Implements IGithubIssue.Comments
    Public Property IssueState As String Implements IGithubIssue.IssueState

    ''' <summary>
    ''' UpdateData derives this by passing the already cleaned title through NiceUrlName.
    ''' </summary>
    Public Property TitleUrlFriendly As String Implements IGithubIssue.TitleUrlFriendly

#End Region


End Class

''' <summary>
''' Link entity joining one issue to one label. UpdateData creates one link for each label on each
''' issue.
''' </summary>
Public Class GithubIssueLabel
    Inherits Entity
    Implements IGithubIssueLabel

    Public Property Issue As GithubIssue Implements IGithubIssueLabel.Issue
    Public Property Label As GithubLabel Implements IGithubIssueLabel.Label
End Class

Partial Public Class GitHubRepository
    Inherits Entity
    Implements IGithubRepository, IGithubRepositoryId

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets only owner and name; UpdateData fills the other properties from the client.
    ''' </summary>
    Public Sub New(owner As String, name As String)
        Me.Owner = owner
        Me.RepositoryName = name
    End Sub

    ''' <summary>
    ''' Each of these properties implements members of both interfaces, so either interface sees the
    ''' same owner and name.
    ''' </summary>
    Public Property [Owner] As String Implements IGithubRepository.Owner, IGithubRepositoryId.Owner
    Public Property [RepositoryName] As String Implements IGithubRepository.RepositoryName, IGithubRepositoryId.RepositoryName

    Public Property Id As Long Implements IGithubRepository.Id
    Public Property GitUrl As String Implements IGithubRepository.GitUrl
    Public Property FullName As String Implements IGithubRepository.FullName
    Public Property Description As String Implements IGithubRepository.Description
    Public Property DefaultBranch As String Implements IGithubRepository.DefaultBranch
    Public Property CreatedAt As Date? Implements IGithubRepository.CreatedAt
    Public Property PushedAt As Date? Implements IGithubRepository.PushedAt
    Public Property UpdatedAt As Date Implements IGithubRepository.UpdatedAt
    Public Property Url As String Implements IGithubRepository.Url
    Public Property SubscribersCount As Integer Implements IGithubRepository.SubscribersCount
    Public Property StargazersCount As Integer Implements IGithubRepository.StargazersCount
    Public Property Size As Long Implements IGithubRepository.Size
    Public Property [Private] As Boolean Implements IGithubRepository.Private
    Public Property HasDownloads As Boolean Implements IGithubRepository.HasDownloads
    Public Property HasIssues As Boolean Implements IGithubRepository.HasIssues
    Public Property HasPages As Boolean Implements IGithubRepository.HasPages
    Public Property HasWiki As Boolean Implements IGithubRepository.HasWiki
    Public Property Homepage As String Implements IGithubRepository.Homepage
    Public Property HtmlUrl As String Implements IGithubRepository.HtmlUrl

    ''' <summary>
    ''' The repository fields need only the client, but labels and issues are registered through
    ''' Me.Database, so the entity must already belong to a database.
    ''' </summary>
    Public Sub UpdateData(client As GitHubClient)
        'Repo
        Dim oRepo = client.GetRepositoy(Me)
        Me.Id = oRepo.Id
        ' CreatedAt and UpdatedAt take a plain DateTime, while PushedAt goes through
        ' NullableDateTime so that a missing push time stays null.
        Me.CreatedAt = oRepo.CreatedAt.DateTime
        Me.PushedAt = oRepo.PushedAt.NullableDateTime
        Me.UpdatedAt = oRepo.UpdatedAt.DateTime
        Me.Url = oRepo.Url
        Me.SubscribersCount = oRepo.SubscribersCount
        Me.StargazersCount = oRepo.StargazersCount
        Me.Size = oRepo.Size
        Me.Private = oRepo.Private
        Me.HasDownloads = oRepo.HasDownloads
        Me.HasIssues = oRepo.HasIssues
        Me.HasPages = oRepo.HasPages
        Me.HasWiki = oRepo.HasWiki
        Me.Homepage = oRepo.Homepage
        Me.HtmlUrl = oRepo.HtmlUrl
        Me.GitUrl = oRepo.GitUrl
        Me.FullName = oRepo.FullName
        Me.Description = oRepo.Description
        Me.DefaultBranch = oRepo.DefaultBranch
        'Labels
        Dim lblList As New List(Of GithubLabel)
        For Each ghLabel In client.GetLabels(Me)
            Dim lbl As New GithubLabel(Me, ghLabel.Name)
            ' The result of GetOrAdd replaces the new instance, so the fields set next land on the
            ' stored label.
            lbl = Me.Database.GetOrAdd(lbl)
            lbl.Url = ghLabel.Url
            lbl.Color = ghLabel.Color
            lbl.LabelUrlFriendly = ghLabel.Name.NiceUrlName
            lblList.Add(lbl)
        Next

        'Issues
        For Each ghIssue In client.GetIssues(Me)
            Dim issue As New GithubIssue(Me, ghIssue.Number)
            issue = Me.Database.GetOrAdd(issue)
            ' Body and title are cleaned first, and the URL-friendly title is then derived from
            ' the cleaned title.
            issue.Body = ghIssue.Body.RemoveNotNormalChars
            issue.Title = ghIssue.Title.RemoveNotNormalChars
            issue.TitleUrlFriendly = issue.Title.NiceUrlName
            issue.CreatedAt = ghIssue.CreatedAt.DateTime
            issue.ClosedAt = ghIssue.ClosedAt.NullableDateTime
            issue.UpdatedAt = ghIssue.UpdatedAt.NullableDateTime
            ' Stores the closer's Name, or Nothing when the issue has no closer.
            issue.ClosedBy = ghIssue.ClosedBy?.Name
            issue.CommentsUrl = ghIssue.CommentsUrl
            issue.Comments = ghIssue.Comments
            issue.EventsUrl = ghIssue.EventsUrl
            issue.HtmlUrl = ghIssue.HtmlUrl
            issue.Id = ghIssue.Id
            issue.Locked = ghIssue.Locked
            ' The issue state is stored as its text form.
            issue.IssueState = ghIssue.State.ToString
            issue.Url = ghIssue.Url
            For Each ghl In ghIssue.Labels
                ' Single throws unless exactly one collected label has this name. A label on an
                ' issue that is absent from the repository's label list, or listed twice, stops
                ' the update.
                Dim label = lblList.Where(Function(l) l.Label = ghl.Name).Single
                Dim issueLabel As New GithubIssueLabel With {.Issue = issue, .Label = label}
                ' Registers the link; the returned value is not used after this.
                issueLabel = Me.Database.GetOrAdd(issueLabel)
            Next
        Next
    End Sub

End Class
