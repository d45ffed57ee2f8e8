' Runs parsed statements against a data source and keeps the timings, status and generated
' requests of each run. A caller invokes Execute, which logs the action in shared sets and calls
' the subclass's Invoke. Invoke, as the non-query subclass shows, first calls
' PrepareDatabaseExecution: Transpile fills Items, then pending bulk tables are loaded. Each
' request then runs on one connection. StartDate, EndDate and Exception drive Status. The shared
' Bag keeps the action until Archive, while BagExecuting holds only runs in progress and feeds
' IsBusy and the IsBusyChanged event.
Imports Sydadex.Sql
Imports ValmeZo.Net
Imports ValmeZo.Language
Imports ValmeZo.Language.Literals
Imports System.Net.Http
''' <summary>
''' Base for one run of RenreVo text. It tracks timings, status and the generated requests, and
''' keeps a static log of actions and of those still running.
''' </summary>
Public MustInherit Class ExecutionAction
    ''' <summary>
    ''' Shared by all instances. It holds every logged action until Archive removes it, and
    ''' AllRequests and IsArchived read it.
    ''' </summary>
    Private Shared ReadOnly Bag As New ConcurrentHashSet(Of ExecutionAction)
    ''' <summary>
    ''' Holds only actions between the start and the end of Execute, so its count decides IsBusy.
    ''' </summary>
    Private Shared ReadOnly BagExecuting As New ConcurrentHashSet(Of ExecutionAction)

    Public Property Catalog As ICommonCatalog
    Public Property Connection As IDataSource
    Public Property RenreVo As String
    Public Property ReadOnlySchema As Boolean = False
    Friend ReadOnly Property Sentences As IEnumerable(Of IStatement)
    Public Property ParseTimeSpan As TimeSpan
    Public Property CreationDate As Date = Date.Now
    Public Property StartDate As Date?
    Public Property EndDate As Date?
    Public Property Exception As Exception
    Public Property RowDataReaderHandler As Action(Of DataTable, Object(), EngineContext)
    Public Property DataReaderHandler As Action(Of IDataReader, EngineContext)
    Public Property IgnoreMaxRowsLimit As Boolean = False

    Public MustOverride Function Invoke(Of T)(engine As EngineContext) As T

    Protected Sub New(sentence As IStatement)
        ' Uses the statement's own text, so RenreVo and Sentences stay in step for a single parsed
        ' statement.
        Me.New(sentence.RenreVo, {sentence})
        Me.Name = sentence.Description
    End Sub
    Protected Sub New(renreVo As String, sentences As IEnumerable(Of IStatement))
        Me.RenreVo = renreVo
        Me._Sentences = sentences
    End Sub
    Shared Event IsBusyChanged(isBusy As Boolean)
    Private _Name As String = Language.Literals.SqlSentence
    Public Property Name As String
        Get
            Return Me._Name
        End Get
        Set(value As String)
            ' Nothing is ignored, so Name keeps its last value or the default
            ' Language.Literals.SqlSentence.
            If value IsNot Nothing Then
                Me._Name = value
            End If
        End Set
    End Property

    Public ReadOnly Property Status As ExecutionStatus
        Get
            ' Order matters: a stored exception reports Error even after EndDate is set, and an
            ' ended run without one reports Correct.
            If Exception IsNot Nothing Then Return ExecutionStatus.[Error]
            If Not StartDate.HasValue Then Return ExecutionStatus.Waiting
            If StartDate.HasValue AndAlso Not EndDate.HasValue Then Return ExecutionStatus.Executing
            Return ExecutionStatus.Correct
        End Get
    End Property

    Public ReadOnly Property IsEnded As Boolean
        Get
            Return EndDate.HasValue
        End Get
    End Property
    Public Property Items As New List(Of SqlExecutionRequest)
    Public Sub Transpile(engine As EngineContext)
        ' Clearing first lets Transpile run again without duplicating requests.
        Me.Items.Clear()
        Dim start As Date = Date.Now
        Dim cntx As New TranspileContext() With {
           .EngineContext = engine,
           .Connection = Connection,
           .SchemaOnly = ReadOnlySchema
        }
        ' Values are applied to each statement first. The whole list is then transpiled in one
        ' call, and each resulting item becomes a request owned by this action.
        For Each item In ((From stm In Sentences
                           Select stm.ApplyValues(engine)).ToList.Transpile(cntx))
            Me.Items.Add(New SqlExecutionRequest(Me, item))
        Next
        ' Holds the time between CreationDate and the moment this call began, for example 40 ms
        ' when created at 10:00:00.000 and transpiled at 10:00:00.040.
        Me.ParseTimeSpan = start.Subtract(Me.CreationDate)
    End Sub
    Public Function MaxRows(engine As EngineContext) As Integer?
        If IgnoreMaxRowsLimit Then Return Nothing
        ' A Nothing engine gives no limit through the null-conditional, and IgnoreMaxRowsLimit
        ' skips the engine setting entirely.
        Return (engine?.MaxRows).NullIfZero
    End Function
    Public Property RecordsAffected As Integer?
    Public ReadOnly Property SQL As String
        Get
            Return ((From s In Me.Items.EmptyIfNull Let code = s.Sql Select code)).JoinSpacedLines()
        End Get
    End Property
    Public ReadOnly Property SqlInfo As String
        Get
            Dim info As New System.Text.StringBuilder
            Dim cat = Catalog
            ' Catalog must be set. A URL from the catalog replaces the per-request details with
            ' text fetched from the server, followed by the URL as an SQL comment.
            Dim sqlUrl = cat.GetSqlUrl(RenreVo)
            If sqlUrl IsNot Nothing Then
                info.AppendLine(cat.GetSqlUrl(RenreVo).TryDownloadStringFromServer(HttpMethod.Get))
                info.AppendLine()
                info.AppendLine(StatementGeneratedOnTheServer.CommentSql)
                info.AppendLine(sqlUrl.ToString.CommentSql)
            Else
                For Each req In Items
                    ' Only requests that have started contribute, so an action that has only been
                    ' transpiled yields an empty string here.
                    If req.StartDate.HasValue Then
                        info.AppendLine(req.SqlInfo)
                    End If
                Next
            End If
            Return info.ToString
        End Get
    End Property
    Public ReadOnly Property Duration As TimeSpan
        Get
            If EndDate.HasValue Then
                Return EndDate.Value.Subtract(StartDate.Value)
            End If
            ' Returns a zero TimeSpan while the action has not ended.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property RenreVoInfo As String
        Get
            Dim info As New Text.StringBuilder
            info.AppendLine(RenreVo)
            info.AppendLine()
            info.AppendLine(CommentInfo)
            Return info.ToString
        End Get
    End Property

    Public ReadOnly Property CommentInfo As String
        Get
            Dim info As New Text.StringBuilder
            info.AppendLine(String.Format(DoubleHyphenSqlGenerationTimeColonParameterMs, ParseTimeSpan.TotalMilliseconds.ToInt))
            ' With no StartDate only the generation time and a not-started note appear. End time,
            ' total time and record count need EndDate, and the count also needs RecordsAffected.
            If Not StartDate.HasValue Then
                info.AppendLine(DoubleHypensQueryExecutionHasNotStarted)
            Else
                info.AppendLine(String.Format(DoubleHyphenStartTimeColonParameter, StartDate?.ToIsoFormatWithTime))
                If EndDate.HasValue Then
                    info.AppendLine(String.Format(DoubleHyphenEndTimeColonParameter, EndDate?.ToIsoFormatWithTime))
                    info.AppendLine(String.Format(DoubleHyphenTotalTimeColonParameterSeconds, Duration.TotalSeconds))
                    If RecordsAffected.HasValue Then
                        info.AppendLine(String.Format(DoubleHyphenNumberOfRecordsColonParameter, RecordsAffected))
                    End If
                End If
            End If
            If Exception IsNot Nothing Then
                info.AppendLine()
                info.AppendLine("-- ERROR --")
                info.AppendLine(Exception.Message.CommentSql)
                info.AppendLine("-- ERROR --")
            End If
            Return info.ToString
        End Get
    End Property
    Public Shared ReadOnly Property AllRequests As List(Of ExecutionAction)
        Get
            ' Returns a sorted copy, so callers can enumerate it while other runs change the bag.
            Return Bag.Keys.OrderBy(Function(r) r.CreationDate).ToList
        End Get
    End Property
    Public Shared ReadOnly Property IsBusy As Boolean
        Get
            Return BagExecuting.Count <> 0
        End Get
    End Property
    Public Shared TotalQueriesExecuted As Integer
    Protected Function Execute(Of T)(engine As EngineContext) As T
        ' Logging to Bag is controlled by the engine's SaveAllLogsInMemory, passed through
        ' ByDefaultTrue, with a Nothing engine also reaching that call.
        If (engine?.SaveAllLogsInMemory).ByDefaultTrue Then
            Bag.TryAdd(Me)
        End If
        If engine IsNot Nothing Then
            engine.RenreVoExecutionRequest.Add(Me)
            engine.CurrentAction?.RenreVoRequests.Add(Me)
        End If
        Try
            ' StartDate is set before BagExecuting is joined, so Status already reports Executing
            ' when the event fires.
            Me.StartDate = Date.Now
            BagExecuting.TryAdd(Me)
            RaiseExecutionStatusChanged()
            Return Me.Invoke(Of T)(engine)
        Catch ex As Exception
            ' The exception is stored before being rethrown, so Status and CommentInfo report the
            ' failure.
            Me.Exception = ex
            Throw
        Finally
            ' Runs on success and failure alike: the counter grows, EndDate is stamped, and the
            ' busy set and event are updated.
            TotalQueriesExecuted += 1
            Me.EndDate = Date.Now
            BagExecuting.TryRemove(Me)
            RaiseExecutionStatusChanged()
        End Try
    End Function

    Friend Sub PrepareDatabaseExecution(engine As EngineContext)
        Transpile(engine)
        BulkTempTables(engine)
    End Sub

    Private Sub BulkTempTables(engine As EngineContext)
        If engine Is Nothing Then Return
        Dim logger = engine.CurrentLogger
        Dim sql = Items
        ' The engine's pending list is taken and cleared before loading, so each pending bulk is
        ' consumed by one action only.
        Dim pendingBulks = engine.PendingBulks.EmptyIfNull
        engine.PendingBulks = Nothing
        For Each bulk In pendingBulks
            Dim ctx As New TranspileContext With {.EngineContext = engine}
            Dim tbl = bulk.Table.Table(ctx)
            ' A bulk whose table resolves to Nothing is skipped.
            If tbl IsNot Nothing Then
                tbl.BulkInto(bulk.MaterializedName, engine)
            End If
        Next

    End Sub

    Public Function Cancel(ex As Exception) As Exception
        ' Returns the same exception so a caller can record and throw in one expression.
        Me.Exception = ex
        Return ex
    End Function
    Public Sub Cancel()
        For Each req In _Items.EmptyIfNull
            Dim cmd = req.Command
            If cmd IsNot Nothing Then
                ' Each command's Cancel call goes through [Try]. Command is then cleared so the
                ' request is not cancelled twice.
                [Try](Sub() cmd.Cancel())
                req.Command = Nothing
            End If
        Next
    End Sub
    Private Shared Sub RaiseExecutionStatusChanged()
        RaiseEvent IsBusyChanged(IsBusy)
    End Sub

    Public Sub Archive()
        Bag.TryRemove(Me)
    End Sub
    Public ReadOnly Property IsArchived As Boolean
        Get
            ' Also true for an action that was never logged, for example when SaveAllLogsInMemory
            ' excluded it.
            Return Not Bag.Keys.Contains(Me)
        End Get
    End Property

    Protected ReadOnly Property IsSigleQueryFromCatalog() As Boolean
        Get
            ' True only for exactly one sentence that is an ICronoConsulta and reports itself as a
            ' catalog query.
            Return Sentences.Count = 1 AndAlso TypeOf Sentences.Single Is ICronoConsulta AndAlso Sentences.Single.Cast(Of ICronoConsulta).IsCatalogQuery()
        End Get
    End Property
End Class

Public Class NonQueryExecutionAction
    Inherits ExecutionAction
    ''' <summary>Constructor for RenreVo text or file from localDir</summary>
    Public Sub New(ds As IDataSource, renreVo As String)
        MyBase.New(renreVo, renreVo.ToStatements)
        Me.Connection = ds
    End Sub
    ''' <summary>Constructor for RenreVo from sentence already parsed</summary>
    Public Sub New(ds As IDataSource, sentence As IStatement)
        MyBase.New(sentence)
        Me.Connection = ds
    End Sub
    Public Function ExecuteNonQuery(engine As EngineContext) As Integer?
        ' The run's summed count becomes the action's RecordsAffected, which CommentInfo then
        ' prints.
        Me.RecordsAffected = Execute(Of Integer?)(engine)
        Return Me.RecordsAffected
    End Function

    Public Overrides Function Invoke(Of T)(engine As EngineContext) As T
        ' Transpiling and bulk loading happen inside Invoke, so they fall within Execute's timing
        ' and error capture.
        PrepareDatabaseExecution(engine)
        Dim result As Integer?
        Using dbConnection = Connection.CreateDataProvider(engine).NewDataConnection()
            For Each req In Me.Items
                Dim c = ExecuteNonQuery(dbConnection, req, engine)
                ' Requests without a count and materialized-view requests add nothing. For counts
                ' 3, none and 5 (view) the result is 3, and it stays Nothing when no request adds
                ' a count.
                If c.HasValue And Not req.IsMaterializedView Then
                    result = result.ZeroIfNull + c
                End If
            Next
            Return result.Cast(Of T)
        End Using

    End Function

    Friend Shared Function ExecuteNonQuery(dbConnection As IDataConnection, request As SqlExecutionRequest, engine As EngineContext) As Integer?
        ' The request's own StartDate is set here, which lets the action's SqlInfo include it.
        request.SetStartDate(engine.Logger, True)
        Dim sql = request.Sql
        Using command = dbConnection.ExecutionCommand(request)
            Try
                ' The running command is exposed on the request so that Cancel can reach it during
                ' execution.
                request.Command = command
                Dim a = command.ExecuteNonQuery(engine)
                ' A negative count leaves the request's earlier RecordsAffected unchanged instead
                ' of storing a negative number.
                If a >= 0 Then
                    request.RecordsAffected = a
                End If
                Return request.RecordsAffected
            Catch ex As Exception
                request.Exception = ex
                Throw
            Finally
                request.Command = Nothing
                request.EndDate = Date.Now
            End Try
        End Using
    End Function

End Class
