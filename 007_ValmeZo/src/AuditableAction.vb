' Wraps one engine action in an audited job. Invoke writes a header, registers a Norteren event
' before running, runs the wrapped action when the definition's condition holds, and records
' Correct or Error. Its Finally block then runs a group of final actions built once in the
' constructor: updating the Norteren event, mailing the log and saving it locally. While the job
' runs, a timer uploads a JSON snapshot of the job's database log rows to Norteren storage every
' 60 seconds; DbLogEnd stops the timer and writes a last snapshot. ResultStatus, ResultDate,
' NorterenEventId and NorterenStoragePath carry the outcome from Invoke to these later steps.
Imports System.Text.Json.Nodes
Imports Sydadex.Sql
Imports Sydadex.API.Norteren

Public Class AuditableAction
    Inherits EngineAction

    Private _Action As EngineAction
    Private _Definition As AuditDefinition

    Public ReadOnly Property Action As EngineAction
        Get
            Return _Action
        End Get
    End Property

    ''' <summary>
    ''' Groups the final actions so they run as one child of the job. Each child goes through
    ''' TryExecute in turn rather than Execute, and the list is fixed when the group is built.
    ''' </summary>
    Private Class FinalActionsGroup
        Inherits EngineAction

        Private ReadOnly Actions As List(Of EngineAction)

        Public Sub New(actions As IEnumerable(Of EngineAction))
            Me.Actions = actions.ToList
        End Sub

        Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
            Return Actions
        End Function

        Public Overrides Sub Invoke(engine As EngineContext)
            For Each child In SubActions()
                child.TryExecute(engine)
            Next
        End Sub

        Public Overrides Function ToString() As String
            Return Language.Literals.FinalActions
        End Function

    End Class

    ''' <summary>
    ''' Child list for the base class: the wrapped action when there is one, then the final-actions
    ''' group, so the group always comes last.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)

        If Action IsNot Nothing Then
            Yield Action
        End If
        Yield FinalActions
    End Function

    Private ReadOnly FinalActions As FinalActionsGroup

    ''' <summary>
    ''' Chosen from the definition when the constructor runs. The order here is the order the final
    ''' actions run: Norteren update, mail, local log.
    ''' </summary>
    Private Iterator Function CreateFinalActions() As IEnumerable(Of EngineAction)
        If Definition.SaveToNorteren Then
            Yield New TaskAction(AddressOf PostEventToNorteren, Language.Literals.AnnotateEventInNorteren)
        End If
        If SendsMails Then
            Yield New TaskAction(AddressOf SendLogMail, String.Format(Language.Literals.SendEmailParameterBetweenParentheses, String.Join(", ", Definition.SendLogTo.EmptyIfNull)))
        End If
        If Definition.SaveLog Then
            Yield New TaskAction(AddressOf SaveLocalLog, Language.Literals.SaveLocalLog)
        End If
    End Function

    <NoSerialize>
    Public Property NorterenEventId As String
    <NoSerialize>
    Public Property NorterenStoragePath As String

    Public Sub New(action As EngineAction, definition As AuditDefinition)
        Me._Action = action
        Me._Definition = definition
        ' Must follow the assignment of _Definition, because ToList in the group constructor
        ' enumerates CreateFinalActions at once and that iterator reads Definition.
        FinalActions = New FinalActionsGroup(CreateFinalActions)
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)

        ' Exposes the database log id as the LogId parse variable only when a log row exists.
        If DbLogId.HasValue Then
            engine.AddParseVariable(New SqlVariable("LogId", DbLogId.Value))
        End If
        Logger.WriteImportantInfo($"Job name: {Name}")
        engine.WriteText("Actions: ")
        engine.WriteText(ActionDescription())
        If Action Is Nothing Then Logger.WriteImportantInfo($"  {Language.Literals.ThisJobHasNoActionDefined}")
        engine.WriteText("")

        Try
            ' This runs before the status is known, so the event is created as Executing with
            ' no end date. A failure here does not stop the job. It must come before
            ' StartStorageLog, which needs the NorterenStoragePath it sets.
            [Try](Sub() SaveToNorteren(engine))
            StartStorageLog(engine)
            ' The parse variable gets "n.a." when no event was created, for example when Norteren
            ' saving is off or the insert failed.
            engine.AddParseVariable(New SqlVariable("NorterenEventId", NorterenEventId.IfIsNull("n.a.")))
            ' A missing condition counts as met. A false condition still ends as Correct; only an
            ' exception yields Error.
            If Definition.Condition Is Nothing OrElse Definition.Condition.Evaluate(Of Boolean)(engine) Then
                Action?.Execute(engine)
            Else
                engine.WriteText(Language.Literals.TheExecutionConditionIsNotMet)
            End If
            ResultStatus = ExecutionStatus.Correct
        Catch ex As Exception
            ResultStatus = ExecutionStatus.Error
            Exception = ex.RelevantException
            ' Rethrows after recording the status and the relevant exception, so the caller still
            ' sees the failure while the Finally block reports it.
            Throw
        Finally
            ' Set before the final actions run, so the Norteren update, the mails and the local
            ' log see the end date and the final status.
            ResultDate = Now
            FinalActions.Execute(engine)
        End Try
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Definition.JobName.IfIsNull("JobName")
        End Get
    End Property

    ''' <summary>
    ''' Points log saving at the wrapped action when it saves its own log, otherwise at this job.
    ''' </summary>
    Public Overrides Function LogAction() As EngineAction
        If Action IsNot Nothing AndAlso Action.ShouldSaveLog Then
            Return Action
        Else
            Return Me
        End If
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Friend Overrides Sub DbLogStart(engine As EngineContext)
        LoadLogTableIfRoot(engine)
        MyBase.DbLogStart(engine)
    End Sub

    ''' <summary>
    ''' Storage logging stops only after the base end step, so the last snapshot is read after that
    ''' step has run.
    ''' </summary>
    Friend Overrides Sub DbLogEnd()
        MyBase.DbLogEnd()
        EndStorageLog()
    End Sub

    <NoSerialize>
    Public ReadOnly Property Definition As AuditDefinition
        Get
            Return Me._Definition
        End Get
    End Property

    ''' <summary>
    ''' Builds the YAML log with the current status. It is called by the first Norteren post, while
    ''' the status is Executing, and again by the final actions.
    ''' </summary>
    Private Function ResultLog(engine As EngineContext) As LogYamlFile
        ResultLog = LogYamlFile(engine, False)
        ResultLog.AddYamlValue("Status", ResultStatus.ToString)
        ResultLog.Title = $"(Norteren) {Name}".NoTranslate
    End Function

    ''' <summary>
    ''' Does nothing unless Norteren saving is on and the engine has a token. The first call inserts
    ''' a new event and keeps its id; later calls, with NorterenEventId set, update the same event
    ''' with the current status, end date and log. Site and calendar are the first and last segments
    ''' returned by SplitSlashes.
    ''' </summary>
    Private Sub SaveToNorteren(engine As EngineContext)
        Dim Token = engine.NorterenToken
        If Definition.SaveToNorteren AndAlso Token IsNot Nothing Then
            Dim Client As New NorterenClient(Token)
            Dim sent As New Sydadex.API.Norteren.NorterenEvent With {
                .Id = NorterenEventId,
                .NorterenId = engine.NorterenId,
                .Name = Name,
                .StartDate = StartExecutionDate,
                .Status = ResultStatus,
                .EndDate = ResultDate,
                .Content = ResultLog(engine).LogToHtml.ToString,
                .ContentType = TextContentType.HTML.ToString.ToLower,
                .Token = Token
            }
            Dim site = engine.NorterenId.SplitSlashes.First
            Dim calendar = engine.NorterenId.SplitSlashes.Last
            Dim original As Sydadex.API.Norteren.NorterenEvent
            If sent.Id Is Nothing Then
                original = Client.InsertEvent(site, calendar, sent)
                NorterenEventId = original.Id
            Else
                original = Client.UpdateEvent(site, calendar, sent.Id, sent)
            End If
            NorterenStoragePath = original.StoragePath
        End If
    End Sub

    ''' <summary>
    ''' Final-action wrapper that reports a failed post by log and system mail, then rethrows so the
    ''' task itself fails.
    ''' </summary>
    Private Sub PostEventToNorteren(engine As EngineContext)
        Try
            SaveToNorteren(engine)
        Catch ex As Exception
            Logger.WriteError(String.Format(Language.Literals.UnexpectedErrorDuringPostToNorterenParameterBetweenParentheses, ex.Message))
            Dim errorKey As String = String.Format(Language.Literals.ExceptionInParameter, "PostEventToNorteren")
            Statics.SystemMail.TrySendMessageSydadex(errorKey, ex.Message, ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when Norteren saving is off or no NorterenId is set, which makes MailContent
    ''' leave out the links block.
    ''' </summary>
    Private Function NorterenInfo(engine As EngineContext) As String
        If Not Definition.SaveToNorteren OrElse engine.NorterenId Is Nothing Then Return Nothing
        Dim CalendarLink = Uris.Norteren.CombineUrl($"{engine.NorterenId}/calendar")
        Dim EventLink = Uris.Norteren.CombineUrl($"{engine.NorterenId}/event/{NorterenEventId}")
        Dim Builder As New Text.StringBuilder
        Builder.AppendLine("---")
        Builder.AppendLine(String.Format(Language.Literals.LogSavedOnParameter, CalendarLink.ToString))
        Builder.AppendLine($"{Language.Literals.DetailColon} {EventLink}")
        Return Builder.ToString
    End Function

    ''' <summary>
    ''' State of the periodic storage upload. StorageLock guards StorageFinished and serialises
    ''' uploads between the timer thread and EndStorageLog.
    ''' </summary>
    Private StorageConnection As IDataSource
    Private StorageTimer As System.Threading.Timer
    Private ReadOnly StorageLock As New Object
    Private StorageFinished As Boolean
    Private LastStorageWarning As String

    Private Shared ReadOnly StorageInterval As TimeSpan = TimeSpan.FromSeconds(60)

    ''' <summary>
    ''' Runs only when a storage path and a database log id both exist, since SaveStorageLog needs
    ''' both. It saves once immediately, then every StorageInterval on a timer thread.
    ''' </summary>
    Private Sub StartStorageLog(engine As EngineContext)
        If NorterenStoragePath IsNot Nothing AndAlso DbLogId.HasValue Then
            StorageConnection = engine.Connection
            SaveStorageLog()
            StorageTimer = New Threading.Timer(
                Sub(state)
                    SavePeriodicStorageLog()
                End Sub,
                Nothing, StorageInterval, StorageInterval)
        End If
    End Sub

    Private Sub SavePeriodicStorageLog()
        ' TryEnter skips a tick while another save or the end step holds the lock, instead of
        ' queueing behind it.
        If Threading.Monitor.TryEnter(StorageLock) Then
            Try
                ' StorageFinished stops a tick that arrives after EndStorageLog from overwriting
                ' the final snapshot.
                If Not StorageFinished Then SaveStorageLog()
            Finally
                Threading.Monitor.Exit(StorageLock)
            End Try
        End If
    End Sub

    Private Sub EndStorageLog()
        If StorageTimer IsNot Nothing Then
            ' Dispose does not wait for a callback that is already running, so the flag and the
            ' final save are done under the lock.
            StorageTimer.Dispose()
            SyncLock StorageLock
                StorageFinished = True
                SaveStorageLog()
            End SyncLock
        End If
    End Sub

    Private Sub SaveStorageLog()
        Try
            Dim startId = DbLogId.Value
            Dim rootId = LoggedAncestors.LastOrDefault?.DbLogId
            ' Queries every row under the outermost logged ancestor, or under this job's own id
            ' when it has none. StorageLog then keeps only this job's subtree.
            Dim rows = StorageConnection.ExecuteQuery(StorageLogRenreVo(rootId.GetValueOrDefault(startId))).DataRows
            Dim nextInterval As Integer? = Nothing
            ' The final snapshot carries a null next_update_seconds, telling readers that no more
            ' updates follow; periodic snapshots carry 60.
            If Not StorageFinished Then
                nextInterval = CInt(StorageInterval.TotalSeconds)
            End If
            Dim json = StorageLog(rows, startId, nextInterval)
            NorterenStorage.Save(NorterenStoragePath, json.ToString)
        Catch ex As Exception
            ' A warning is written only when the message differs from the previous one, so a
            ' persistent failure is not repeated every minute.
            If ex.Message <> LastStorageWarning Then
                LastStorageWarning = ex.Message
                Logger.WriteWarning(String.Format(Language.Literals.CouldNotSaveTheLogInNorterenColonParameter, ex.Message))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' rootId is a Long, so only a number is interpolated into the SQL. The ORDER BY Id is what
    ''' StorageLog depends on.
    ''' </summary>
    Public Shared Function StorageLogRenreVo(rootId As Long) As String
        Return $"
SELECT
	Id	id,
	ParentId parent_id,
	RootId root_id,
	StartDate start_date,
	EndDate end_date,
	DurationMinutes duration_minutes,
	Description	description,
	RowsCount	rows_count,
	MessageError	message_error,
	[User]	[user]
FROM crono.logs WHERE RootId = {rootId}
ORDER BY Id".NoTranslate
    End Function

    Public Shared Function StorageLog(rows As IEnumerable(Of DataRow), jobId As Long, nextUpdateSeconds? As Integer) As JsonObject
        Dim result As JsonArray = New JsonArray
        Dim ids As New HashSet(Of Long)
        For Each row In rows
            Dim id = Convert.ToInt64(row("id"))
            Dim parentId = row.GetItem(Of Long)("parent_id", -1)
            ' A row is kept if it is the job itself or its parent was kept earlier, so this
            ' relies on the Id ordering of StorageLogRenreVo placing parents before children.
            ' Example: job 10 with rows 5, 10 (parent 5), 11 (parent 10), 12 (parent 11) and
            ' 13 (parent 5) keeps 10, 11 and 12.
            If id = jobId OrElse ids.Contains(parentId) Then
                ids.Add(id)
                result.Add(row.ToJsonObject)
            End If
        Next
        ' Wraps the kept rows with a timestamp, machine, user and version details.
        Return New JsonObject From {
            {"timestamp", JsonValue.Create(DateTimeOffset.Now)},
            {"version_info", EntryAssembly.LongDescription},
            {"computer_name", Device.ComputerName},
            {"user_name", Device.UserName},
            {"operating_system", Statics.OperatingSystem?.FullName},
            {"next_update_seconds", JsonValue.Create(nextUpdateSeconds)},
            {"data", result}
        }
    End Function

    ''' <summary>
    ''' True when any of the three recipient lists is set, even if it is empty; SendMail then skips
    ''' empty lists.
    ''' </summary>
    Private ReadOnly Property SendsMails As Boolean
        Get
            With Definition
                Return .SendLogTo IsNot Nothing OrElse .SendSuccessLogTo IsNot Nothing OrElse .SendFailureLogTo IsNot Nothing
            End With
        End Get
    End Property

    ''' <summary>
    ''' Starts as Executing, which is what the first Norteren post sends. Invoke sets Correct or
    ''' Error before the final actions run.
    ''' </summary>
    Private ResultStatus As ExecutionStatus = ExecutionStatus.Executing
    Private ResultDate As Date?

    Private Sub SendLogMail(engine As EngineContext)
        If LogFile(engine) Is Nothing Then Logger.WriteLine(Language.Literals.ThisLogHasNotBeenSaved)
        With Definition
            Dim IsError As Boolean = ResultStatus = ExecutionStatus.Error
            Dim subject As String = $"{Name}{If(IsError, .ErrorMark, .OkMark)}"
            Dim content As String = MailContent(engine)
            ' SendLogTo receives the log on every run; the next call picks the failure or success
            ' list by status.
            SendMail(subject, content, .SendLogTo, engine)
            SendMail(subject, content, If(IsError, .SendFailureLogTo, .SendSuccessLogTo), engine)
        End With
    End Sub

    Private Sub SendMail(subject As String, content As String, addresses As IEnumerable(Of System.Net.Mail.MailAddress), engine As EngineContext)
        ' Null or empty recipient lists send nothing.
        If addresses.IsNullOrEmpty Then Exit Sub
        Dim Action As New SendMailAction With {
            .ToAddresses = addresses.Select(Function(m) m.NiceToString),
            .Subject = subject.ToExpression,
            .Content = content.ToExpression
        }
        Action.Execute(engine)
    End Sub

    Private Function MailContent(engine As EngineContext) As String
        Dim Builder As New Text.StringBuilder
        Builder.AppendLine(Definition.LogContent.Evaluate(Of String)(engine))
        ' Norteren links are appended after two blank lines only when NorterenInfo returns text.
        Dim [String] As String = NorterenInfo(engine)
        If [String] IsNot Nothing Then
            Builder.AppendLine()
            Builder.AppendLine()
            Builder.AppendLine([String])
        End If
        Return Builder.ToString
    End Function

    Private Sub SaveLocalLog(engine As EngineContext)
        ' Falls back to a new temporary text file when the job has no log file, so the result is
        ' always written somewhere.
        Dim file As IO.FileInfo = LogFile(engine).IfIsNull(TempDirectory.GetTempTxtFile)
        ResultLog(engine).Save(file)
        Logger.WriteLine(Language.Literals.JobSavedLocally)
    End Sub

End Class
