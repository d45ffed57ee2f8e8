' Builds and runs the closing steps of a job. JobFinalAction.CreateActions yields, in this order,
' a post of the job's event to Norteren, a log mail, and saving the log locally. Invoke runs each
' step and logs its errors without stopping the others. NorterenEventId carries the event id from
' the insert made at JobStarted to later updates and mail links. SendLogMailAction composes the
' mail from the job's outcome. CreateIfNotExistsAction issues a CREATE ... IF NOT EXISTS statement
' for one database object.
Imports System.IO
Imports Sydadex.API
Imports Sydadex.Sql

Public Class JobFinalAction : Inherits EngineAction

    Public Property Job As JobAction

    Public ReadOnly Property PublishToNorteren As Boolean
        Get
            Return Job.JobDefinition.SaveToNorteren
        End Get
    End Property


    ''' <summary>
    ''' Set by the first successful insert. Later saves then update that same event, and LogEventUrl
    ''' uses it for the event link.
    ''' </summary>
    <NoSerialize>
    Public Property NorterenEventId As String

    Public Overrides Sub Invoke(engine As EngineContext)
        For Each a In Me.SubActions
            Try
                ' Each sub-action has its own Try, so a failed Norteren post still lets the mail
                ' and the local log save run.
                a.Execute(engine)
            Catch ex As Exception
                Logger.WriteError(ex)
            End Try
        Next
    End Sub

    Public Sub JobStarted(engine As EngineContext)
        ' Creates the event when the job starts, so the final post updates that event instead of
        ' creating a second one.
        [Try](Sub() SaveToNorteren(engine))
    End Sub

    Private ReadOnly Property SendMails As Boolean
        Get
            Dim jd = Job.JobDefinition
            ' True when the definition has any of the three recipient lists set, even an empty
            ' one. SendMail then skips empty lists.
            Return jd IsNot Nothing AndAlso (jd.SendLogTo IsNot Nothing Or jd.SendSuccessLogTo IsNot Nothing Or jd.SendFailureLogTo IsNot Nothing)
        End Get
    End Property

    Public Sub SaveToNorteren(engine As EngineContext)
        Dim token = engine.NorterenToken
        If PublishToNorteren AndAlso token IsNot Nothing Then
            Dim norteren As New NorterenClient(token)
            Dim currentJob = Job
            Dim jobMain = currentJob.MainAction
            ' While the main action has no status yet, as at JobStarted, the start date and status
            ' come from the job itself. EndDate is always taken from the main action.
            Dim dateSource As EngineAction = If(jobMain.Status = Nothing, currentJob, jobMain)
            Dim log = UpdatedLogFile(engine)
            log.Title = $"(Norteren) {Job.Name}".NoTranslate
            Dim eve = New Sydadex.API.Norteren.NorterenEvent With {
                .Id = NorterenEventId,
                .NorterenId = engine.NorterenId,
                .Name = Job.Name,
                .StartDate = dateSource.StartExecutionDate,
                .Status = dateSource.Status,
                .EndDate = jobMain.EndExecutionDate,
                .Content = log.LogToHtml.ToString,
                .ContentType = TextContentType.HTML.ToString.ToLower,
                .Token = token
            }
            ' NorterenId is read as server/calendar. For example "srv/main" gives server "srv"
            ' and calendar "main". A value with no slash uses the same text for both.
            Dim server = engine.NorterenId.SplitSlashes.First
            Dim calendar = engine.NorterenId.SplitSlashes.Last
            ' No id yet means a first publication: insert the event and keep the returned id.
            ' Otherwise update the existing event.
            If eve.Id Is Nothing Then
                Dim e2 = norteren.InsertEvent(server, calendar, eve)
                NorterenEventId = e2.Id
            Else
                norteren.UpdateEvent(server, calendar, eve.Id, eve)
            End If
        End If
    End Sub

    Public Sub PostEventToNorteren(engine As EngineContext)
        Try
            SaveToNorteren(engine)
        Catch ex As Exception
            Me.Logger.WriteError(String.Format(Language.Literals.UnexpectedErrorDuringPostToNorterenParameterBetweenParentheses, ex.Message))
            Dim message = String.Format(Language.Literals.ExceptionInParameter, NameOf(PostEventToNorteren))
            Statics.SystemMail.TrySendMessageSydadex(message, ex.Message, ex)
            ' Rethrows after logging and mailing, so the task still fails, and the Invoke loop
            ' logs it again and goes on.
            Throw
        End Try
    End Sub

    Private Sub SaveLog(engine As EngineContext)
        ' Falls back to a temporary text file when the job defines no log file.
        Dim savedFile = Job.LogFile(engine).IfIsNull(TempDirectory.GetTempTxtFile)
        UpdatedLogFile(engine).Save(savedFile)
        Me.Logger.WriteLine(Language.Literals.JobSavedLocally)
        ' CommitLog reads this field, so it relies on SaveLog having run first.
        Me.SavedLogFile = savedFile
    End Sub

    Private SavedLogFile As FileInfo

    Public Sub CommitLog(engine As EngineContext)
        Dim saved = SavedLogFile
        If saved.ExistsNow Then
            Dim log As New LogYamlFile(saved)
            Statics.OperatingSystem.CommitLog(engine.ProjectConfig, log)
        End If
    End Sub

    Private Function UpdatedLogFile(engine) As LogYamlFile
        Dim log = Job.LogYamlFile(engine, False)
        log.Title = $"(Norteren) {Job.Name}".NoTranslate
        Return log
    End Function

    Private Function LogUrl(engine As EngineContext) As Uri
        ' Without publishing or a NorterenId there is no link, so the mails carry no calendar
        ' block.
        If Not PublishToNorteren Or engine.NorterenId Is Nothing Then Return Nothing
        ' For example, NorterenId "srv/main" gives the path "srv/main/calendar", combined with the
        ' Norteren base Uri.
        Return Uris.Norteren.CombineUrl($"{engine.NorterenId}/calendar")
    End Function

    Private Function LogEventUrl(engine As EngineContext) As Uri
        If Not PublishToNorteren Or engine.NorterenId Is Nothing Then Return Nothing
        ' NorterenEventId is Nothing until an insert has succeeded, and then the link ends in
        ' "/event/".
        Return Uris.Norteren.CombineUrl($"{engine.NorterenId}/event/{Me.NorterenEventId}")
    End Function

    Public Function LogSavedInfo(engine As EngineContext) As String
        Dim url = LogUrl(engine)
        ' Without a calendar link, LogSavedInfo returns Nothing and GetContent adds no link block
        ' to the mail.
        If url Is Nothing Then Return Nothing
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("---")
        sb.AppendLine(String.Format(Language.Literals.LogSavedOnParameter, url.ToString))
        sb.AppendLine($"{Language.Literals.DetailColon} {LogEventUrl(engine)}")
        Return sb.ToString
    End Function

    Public Overrides Function ToString() As String
        Return Language.Literals.FinalActions
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        ' The Norteren post is yielded before the mail, so NorterenEventId is already set when the
        ' mail builds its event link.
        If PublishToNorteren Then Yield New TaskAction(AddressOf PostEventToNorteren, Language.Literals.AnnotateEventInNorteren)
        If SendMails Then
            Yield New SendLogMailAction(Me)
        End If
        If (Job.JobDefinition?.SaveLog).ByDefaultTrue Then Yield New TaskAction(AddressOf SaveLog, Language.Literals.SaveLocalLog)
    End Function

End Class

Public Class SendLogMailAction : Inherits EngineAction

    Private ReadOnly Job As JobAction
    Private ReadOnly JobFinalAction As JobFinalAction

    Public Sub New(final As JobFinalAction)
        Me.JobFinalAction = final
        Me.Job = final.Job
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' The main action's error state chooses both the subject mark and which extra recipient
        ' list gets the mail.
        Dim error_ = Job.MainAction.IsError
        If Job.LogFile(engine) Is Nothing Then Me.Logger.WriteLine(Language.Literals.ThisLogHasNotBeenSaved)
        Dim subject = Job.Name
        Dim jd = Job.JobDefinition
        If error_ Then
            subject &= jd?.ErrorMark
        Else
            subject &= jd?.OkMark
        End If
        Dim content = GetContent(engine)
        ' The general list always receives the mail, then either the failure list or the success
        ' list does. An address on both lists gets two mails.
        SendMail(subject, content, jd?.SendLogTo, engine)
        If error_ Then
            SendMail(subject, content, jd?.SendFailureLogTo, engine)
        Else
            SendMail(subject, content, jd?.SendSuccessLogTo, engine)
        End If

    End Sub

    Private Sub SendMail(subject As String,
                         content As String,
                         addresses As IEnumerable(Of System.Net.Mail.MailAddress),
                         engine As EngineContext)
        ' Null or empty lists send nothing.
        If Not addresses.IsNullOrEmpty Then
            Dim mail = New SendMailAction With {
            .ToAddresses = addresses.EmptyIfNull.Select(Function(m) m.NiceToString),
            .Subject = subject.ToExpression(Of String),
            .Content = content.ToExpression(Of String)
        }
            mail.Execute(engine)
        End If
    End Sub

    Private Function GetContent(engine As EngineContext) As String
        Dim sb As New Text.StringBuilder
        ' The log content is evaluated against the engine. With no job definition this appends
        ' just an empty line.
        sb.AppendLine(Job.JobDefinition?.LogContent.Evaluate(engine))
        Dim info = JobFinalAction.LogSavedInfo(engine)
        If info IsNot Nothing Then
            sb.AppendLine()
            sb.AppendLine()
            sb.AppendLine(info)
        End If
        Return sb.ToString
    End Function


    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Dim rec = (Job.JobDefinition?.SendLogTo).EmptyIfNull
            ' Only the general SendLogTo list is shown. The success and failure lists are not
            ' included.
            Return String.Format(Language.Literals.SendEmailParameterBetweenParentheses, String.Join(", ", rec))
        End Get
    End Property

End Class


Public Class CreateIfNotExistsAction : Inherits EngineAction

    Private ReadOnly ObjectKind As DataBaseObjectTypes
    Private ReadOnly ObjectName As String

    Public Sub New(ByVal objectType As DataBaseObjectTypes, name As String)
        Me.ObjectName = name
        Me.ObjectKind = objectType
    End Sub

    Public Function Code() As String
        ' The object kind's DescriptionAttribute supplies the keyword, and the name goes through
        ' EncorchetaSiToca. A database named Sales gives "CREATE <description> IF NOT EXISTS"
        ' followed by that name.
        Return $"CREATE {ObjectKind.DescriptionAttribute} IF NOT EXISTS {ObjectName.EncorchetaSiToca}"
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim con = engine.Connection
        ' When creating a database on SQL Server, the connection is cloned without a default
        ' database, so connecting does not depend on the database about to be created.
        If ObjectKind = DataBaseObjectTypes.Database AndAlso TypeOf engine.Connection Is DatasourceSqlServer Then
            con = con.CloneWithoutDefaultDatabase
        End If
        Me.ExecuteNonQuery(con, Code, engine)
        Logger.WriteLine(String.Format(Language.Literals.ParameterCorrectlyExecuted, Me.ToString))
    End Sub

    Public Overrides Function ToString() As String
        ' Used in the success log line. Unlike Code, it leaves out IF NOT EXISTS and does not pass
        ' the name through EncorchetaSiToca.
        Return $"CREATE {ObjectKind.DescriptionAttribute} {ObjectName}"
    End Function
End Class
