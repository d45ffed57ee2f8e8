' Turns a LibGit2Sharp commit plus its repository wrapper into a row of the Github Commits table,
' copying the identity, time, author, links and message. The constructor does all the work: it
' flattens the commit's data and splits an ExecutionStatus hashtag out of the message text. The
' author-facing members then read from the stored mail address and timestamp.
Imports LibGit2Sharp
Imports System.Net.Mail
Imports System.Text.Json.Serialization
Imports ValmeZo
Imports Sydadex.Sql

<TableName("Github", "Commits")>
Partial Public Class CronodoroCommit
    Implements ICronodoroUserInteraction

    Public Property Repository As CronodoroRepo
    <MaxLength(40)>
    Public Property Sha As String
    Public Property Message As String
    Public Property Datetime As Date
    Public ReadOnly Property Author As String Implements ICronodoroUserInteraction.NameAndMail
        Get
            Return MailAddress.NameAndMail
        End Get
    End Property
    <MaxLength(200)>
    Public Property Url As Uri
    Public Property Status As ExecutionStatus?
    <JsonIgnore>
    Public Property MailAddress As MailAddress Implements ICronodoroUserInteraction.MailAddress
    Public Property IsLog As Boolean
    Public ReadOnly Property [Date] As Date
        Get
            Return Datetime.TruncateTime
        End Get
    End Property
    Private CommitMessage As String
    <JsonIgnore>
    Public ReadOnly Property HoursElapsed As Integer Implements ICronodoroUserInteraction.HoursElapsed
        Get
            Return Datetime.HoursElapsed()
        End Get
    End Property

    Public Sub New(c As Commit, repo As CronodoroRepo)
        Repository = repo
        ' The author offset is converted to local time before it is dropped, so Datetime, Date and
        ' HoursElapsed all follow the local clock.
        Datetime = c.Author.When.ToLocalTime().DateTime
        MailAddress = c.Author.MailAddress
        Sha = c.Sha
        TreeSha = c.Tree.Sha
        ' Parent SHAs are joined by commas: a merge commit gives "shaA,shaB", and a root commit
        ' gives an empty string.
        Parents = String.Join(",", c.Parents.Select(Function(p) p.Sha))
        Url = repo.GetCommitUrl(c.Sha)
        Dim maxSize = GetType(CronodoroCommit).GetPropertyByName("Message").MaxLength

        ' The message is cut to the Message property's MaxLength before whitespace is trimmed and
        ' hashtags are removed, so the stored Message can end up shorter than the limit.
        CommitMessage = c.Message.Left(maxSize).TrimAllWhitespace()
        Dim hashtags = GetEnumValues(Of ExecutionStatus).Select(Function(s) $"#{s.ToString()}")
        Message = CommitMessage.TextWithoutHashtags(hashtags)
        ' Status is parsed from CommitMessage rather than Message, because Message no longer holds
        ' the hashtags.
        Status = CommitMessage.GetEnumHashtag(Of ExecutionStatus)
    End Sub

    <MaxLength(100)>
    Public ReadOnly Property RepositoryFullname As String
        Get
            Return Repository.FullName
        End Get
    End Property

    Public Function GithubUser() As String
        ' When MailAddress is Nothing, the lookup key becomes Nothing instead of throwing.
        Dim key = MailAddress?.Address
        Return CType(CronodoroDb.GithubUsers, Dictionary(Of String, String)).GetIfExists(key)
    End Function

End Class
