' Runs a job's closing steps once its main action is done: it opens a GitHub issue on failure,
' records the run as an event in Norteren, mails the log and saves it to disk. CreateActions
' yields these as sub-actions in a fixed order, and Invoke runs each one in turn. Invoke catches
' and logs any exception, so a failing step does not stop the ones after it. State is shared
' through properties that later steps read. IssueUrl is set by the issue step. NorterenEventId is
' set by each save, so JobStarted and the closing post write to the same event.
Imports System.Text
Imports ValmeZo
Imports ValmeZo.Language
Imports DralaZa.Literals
Imports Sydadex.API
Imports Sydadex.Sql
Imports Crono.APIs
Imports System.Xml.Linq
Imports System.Runtime.CompilerServices
Imports CommonMark
Imports System.IO
Imports Google.Cloud.Translation.V2
Imports Octokit

Public Class JobFinalAction : Inherits EngineAction : Implements IJobFinalAction
    Public Property Job As JobAction

    Private Function NorterenClient() As NorterenClient
        ' Each call builds a new client from the job's own token, even when SaveInNorteren falls
        ' back to the engine's token for the upsert.
        Return New NorterenClient(Job.NorterenToken)
    End Function

    Public Sub JobStarted(engine As EngineContext) Implements IJobFinalAction.JobStarted
        [Try](Sub() SaveInNorteren(engine))
    End Sub

    Private ReadOnly Property PublishToNorteren As Boolean
        Get
            Return Job.NorterenId IsNot Nothing
        End Get
    End Property


    Private _ProjectInfo As ProjectInfo
    Public ReadOnly Property ProjectInfo As ProjectInfo
        Get
            If _ProjectInfo Is Nothing And PublishToNorteren Then
                ' NorterenId is either one project id or two parts separated by "/", e.g. "x/y"
                ' gives First "x" and Last "y". Zero or three or more parts give Nothing.
                Dim parameters = EmptyIfNull(Job.NorterenId?.Split("/"))
                If parameters.Count = 1 Then
                    _ProjectInfo = NorterenClient.GetPageInfoProjectFromId(parameters.Single)
                ElseIf parameters.Count = 2 Then
                    _ProjectInfo = NorterenClient.GetPageInfoProject(parameters.First, parameters.Last)
                Else
                    ' This result is not cached, so a malformed id is split again on every read.
                    Return Nothing
                End If
            End If

            Return _ProjectInfo
        End Get
    End Property

    Public ReadOnly Property NorterenKey As String Implements IJobFinalAction.NorterenKey
        Get
            Return ProjectInfo?.Id
        End Get
    End Property
    Public Property NorterenEventId As String Implements IJobFinalAction.NorterenEventId

    ''' <summary>
    ''' A step that throws only has its exception logged, and the loop carries on with the next
    ''' step.
    ''' </summary>
    Public Overrides Sub Invoke(engine As EngineContext)
        For Each a In SubActions()
            Try
                a.Execute(engine)
            Catch ex As Exception
                Logger.WriteLine(ex)
            End Try
        Next
    End Sub

    Public Sub SaveInNorteren(engine As EngineContext) Implements IJobFinalAction.SaveInNorteren
        ' The job's token takes precedence, and the engine's token is the fallback. If neither is
        ' set and publishing is on, NorterenTokenMissing is thrown. Without a NorterenId nothing
        ' happens, even when there is no token.
        Dim actualnorterentoken = IfIsNull(Job.NorterenToken, engine.NorterenToken?.Token)
        If PublishToNorteren Then
            If actualnorterentoken IsNot Nothing Then
                Dim a = Job
                Dim d = a.MainAction
                ' While the main action is still Waiting, as it is when called from JobStarted,
                ' the start date and status come from the job itself. Otherwise they come from the
                ' main action. The end date always comes from the main action.
                Dim b = If(d.Status = ActionStatus.Waiting, a, d)
                ' Id is whatever NorterenEventId holds, which is the id returned by an earlier
                ' save. JobStarted and the closing step therefore refer to the same event.
                ' IssueUrl is set only if the issue step ran first.
                Dim ev = New [Event] With {
                                    .Id = NorterenEventId,
                                    .Calendar = NorterenKey,
                                    .Name = Job.Name,
                                    .IssueUrl = IssueUrl?.ToString,
                                    .StartDate = b.StartExecutionDate,
                                    .Status = b.Status.ToString,
                                    .EndDate = d.EndExecutionDate,
                                    .TimeZone = Device.IanaCode,
                                    .Content = CType(a.TextLog(engine).LogToHtml, XNode).ToString,
                                    .ContentType = TextContentType.HTML.ToString.ToLower}
                Dim e = NorterenClient.UpsertEvent(ev, actualnorterentoken)
                ' Storing the returned id makes the next save update this event rather than create
                ' another one. It also gives LogEventUrl the id it needs.
                NorterenEventId = e.Id
                Logger.WriteLine($"{Literals.EventSavedOnNorterenColon} {e.Id}")
            Else
                Throw New NorterenTokenMissing
            End If
        End If
    End Sub

    Public Property IssueUrl As Uri Implements IJobFinalAction.IssueUrl
    Public Sub CreateGithubIssue(engine As EngineContext) Implements IJobFinalAction.CreateGithubIssue
        Dim config = Job.CreateIssue
        ' An issue is created only when the main action did not complete successfully. Its title
        ' and the middle of its body are the exception message.
        If Not Job.MainAction.IsCompletedSuccefully Then
            Dim cli As New GitHubClient(config.Token)
            Dim issue As New NewIssue(Job.MainAction.ExceptionMessage)
            Dim sb As New StringBuilder
            sb.AppendLine(AProblemHasOccurredDuringTheLoadJob)
            sb.AppendLine()
            sb.AppendLine(Job.MainAction.ExceptionMessage)
            sb.AppendLine()
            ' When Norteren publishing is off, LogSavedInfo is Nothing and the body ends with an
            ' empty line.
            sb.AppendLine(EmptyIfNull(LogSavedInfo))
            issue.Body = sb.ToString
            If config.Assignee IsNot Nothing Then
                issue.Assignees.Add(config.Assignee)
            End If
            For Each l In EmptyIfNull(config.Labels)
                issue.Labels.Add(l)
            Next
            Dim result = cli.CreateIssue(config.Owner, config.RepositoryName, issue)
            ' SaveInNorteren and the log mail read IssueUrl later, so this step must run before
            ' them.
            IssueUrl = result.HtmlUrl.ToUri
            Logger.WriteLine($"{IssueCreatedOnGithubColon} {IssueUrl}")
        Else
            Logger.WriteLine(IssueIsNotCreatedBecauseTheJobCompletedSuccessfully)
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return FinalActions
    End Function

    Public Function LogUrl() As Uri
        ' Both conditions are needed. ProjectInfo is Nothing whenever the id does not split into
        ' one or two parts.
        If PublishToNorteren And ProjectInfo IsNot Nothing Then
            Return $"https://calendar.example/{ProjectInfo.Code}/calendar".ToUri
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' If the event has not been saved yet, NorterenEventId is Nothing and the link ends without an
    ''' id.
    ''' </summary>
    Public Function LogEventUrl() As Uri
        If PublishToNorteren And ProjectInfo IsNot Nothing Then
            Return $"https://calendar.example/{ProjectInfo.Code}/event/{NorterenEventId}".ToUri
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' This text block is appended to the issue body and the log mail. It is Nothing whenever
    ''' LogUrl is, so callers use Nothing to mean the log was not published.
    ''' </summary>
    Public Function LogSavedInfo() As String
        If LogUrl() IsNot Nothing Then
            Dim sb As New StringBuilder
            sb.AppendLine("---")
            sb.AppendLine(String.Format(LogSavedOnParameter, LogUrl.ToString))
            sb.AppendLine($"{DetailColon} {LogEventUrl.ToString}")
            Return sb.ToString()
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The yield order is the execution order. The issue step comes before the post, so the saved
    ''' event carries IssueUrl. The post comes before the mail, so the mail links to the saved
    ''' event.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        If Job.CreateIssue IsNot Nothing Then
            Yield New TaskAction(AddressOf CreateGithubIssue, CreateIssueOnGithub)
        End If
        If PublishToNorteren Then
            Yield New TaskAction(AddressOf PostEventToNorteren, AnnotateEventInNorteren)
        End If

        If Not Job.SendLogTo.IsNullOrEmpty Then
            Yield New SendLogMailAction(Me)
        End If

        If EngineContext.Default.BakDirectory IsNot Nothing Then
            Yield New TaskAction(AddressOf SaveLog, SaveLocalLog)
        End If
    End Function

    ''' <summary>
    ''' After logging and notifying, the exception is thrown again, and Invoke then logs it too.
    ''' </summary>
    Public Sub PostEventToNorteren(engine As EngineContext)
        Try
            SaveInNorteren(engine)
        Catch ex As Exception
            Logger.WriteLine(ex.Message)
            Logger.WriteError(String.Format(UnexpectedErrorDuringPostToNorterenParameterBetweenParentheses, ex.Message))
            AwsAmazon.TrySendMessageCrono(String.Format(ExceptionInParameter, "PostEventToNorteren"), ex.Message, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Every failure here, including failing to create the directory or write the file, is logged
    ''' and swallowed.
    ''' </summary>
    Private Sub SaveLog(engine As EngineContext)
        Try
            Dim file = Job.LogFile(engine)
            If file IsNot Nothing Then
                file.Directory.CreateIfNotExists()
                file.WriteText(Job.TextLog(engine))
                Logger.WriteLine(JobSavedLocally)
            Else
                Logger.WriteLine(TheLogHasNotBeenSavedLocally)
            End If
        Catch ex As Exception
            Logger?.WriteLine(ex)
        End Try
    End Sub

End Class
