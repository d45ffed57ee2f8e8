' Tracks one request to run RenreVo text: it holds the parsed statements and an EngineContext,
' turns them into SqlExecutionRequest items for a dialect, runs a supplied data action, and
' records timing, row counts and any exception for reporting. A shared set keeps requests for
' listing, and a second shared set holds those currently running, which drives IsBusy and the
' IsBusyChanged event. The calls run in order: construct, then ExecuteQuery or ExecuteNonQuery,
' which go through Execute; Execute calls CalculateSqlRequests first, so Items stays Nothing until
' then. Status, CommentInfo and RenreVoInfo read the StartDate, EndDate and Exception set along
' that path.
#Region "Imports"

Imports System.Data
Imports System.Net.Http
Imports System.Text
Imports Sydadex.Sql
Imports Sydadex.Sql.CoreModule
#End Region

Public Class RenreVoExecutionRequest
    ''' <summary>
    ''' Incremented once per Execute call, in its Finally block, so runs that throw are counted too.
    ''' </summary>
    Public Shared TotalQueriesExecuted As Integer

    ''' <summary>
    ''' Filled by the constructor when SaveAllLogsInMemory is true or the context is Nothing, read
    ''' by AllRequests, and emptied only through Archive.
    ''' </summary>
    Private Shared ReadOnly Bag As New ConcurrentHashSet(Of RenreVoExecutionRequest)

    ''' <summary>
    ''' Holds a request from the moment Execute sets StartDate until its Finally block, so IsBusy is
    ''' true while any request is running.
    ''' </summary>
    Private Shared ReadOnly BagExecuting As New ConcurrentHashSet(Of RenreVoExecutionRequest)

    Public Shared Event IsBusyChanged(isBusy As Boolean)

    Public Shared ReadOnly Property AllRequests As List(Of RenreVoExecutionRequest)
        Get
            ' Returns a new snapshot list on each call, oldest request first.
            Return Bag.Keys.OrderBy(Function(r) r.CreationDate).ToList
        End Get
    End Property

    Public Shared ReadOnly Property IsBusy As Boolean
        Get
            Return BagExecuting.Count <> 0
        End Get
    End Property

    ''' <summary>
    ''' Assigning Nothing through Name leaves the previous value, so the name only changes to a
    ''' non-Nothing string.
    ''' </summary>
    Private _Name As String = Language.Literals.SqlSentence

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            If value IsNot Nothing Then
                _Name = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set by CalculateSqlRequests as the time from CreationDate to the start of that call, so any
    ''' wait between construction and execution is included.
    ''' </summary>
    Public Property ParseTimeSpan As TimeSpan

    Public Property CreationDate As Date = Date.Now

    Public Property StartDate As Date?

    Public Property EndDate As Date?

    Public Property Exception As Exception

    Public Property RowDataReaderHandler As Action(Of DataTable, Object(), Logger)

    Public Property DataReaderHandler As Action(Of IDataReader, Logger)

    ''' <summary>
    ''' Checks run in this order, so a stored exception reports Error even after EndDate is set, and
    ''' Cancel(ex) gives Error even if the request never started.
    ''' </summary>
    Public ReadOnly Property Status As ExecutionStatus
        Get
            If Not Exception Is Nothing Then
                Return ExecutionStatus.Error
            ElseIf StartDate Is Nothing Then
                Return ExecutionStatus.Waiting
            ElseIf EndDate Is Nothing Then
                Return ExecutionStatus.Executing
            Else
                Return ExecutionStatus.Correct
            End If
        End Get
    End Property

    Public ReadOnly Property IsEnded As Boolean
        Get
            Return Me.EndDate IsNot Nothing
        End Get
    End Property

    Public Property RenreVo As String

    Friend ReadOnly Property Sentences As IEnumerable(Of IStatement)

    Friend ReadOnly Property TranspilingContext As EngineContext

    Public Property ReadOnlySchema As Boolean = False

    Public Sub New(sentence As IStatement, context As EngineContext)
        ' Uses the statement's own RenreVo text, so SqlInfo and CommentInfo show that statement's
        ' source.
        Me.New(sentence.RenreVo, {sentence}, context)
    End Sub

    Public Sub New(renreVo As String, context As EngineContext)
        ' Whatever TryToStatements returns becomes Sentences; an empty result later makes Execute
        ' throw its parse error.
        Me.New(renreVo, renreVo.TryToStatements, context)
    End Sub

    Public Sub New(renreVo As String)
        Me.New(renreVo, Nothing)
    End Sub

    Friend Sub New(renreVo As String, sentences As IEnumerable(Of IStatement), context As EngineContext)
        ' This check runs before a missing context is replaced, so with no context the value
        ' passed to ByDefaultTrue is Nothing, not a setting of the new EngineContext.
        If (context?.SaveAllLogsInMemory).ByDefaultTrue Then
            Bag.TryAdd(Me)
        End If
        Me.RenreVo = renreVo
        Me._Sentences = sentences
        If context Is Nothing Then
            context = New EngineContext
        End If
        ' A caller's context without ParseOptions is changed in place to use the current Windows
        ' user's defaults.
        If context.ParseOptions Is Nothing Then
            context.ParseOptions = Device.CurrentWindowsUser.DefaultParseOptions
        End If
        Me._TranspilingContext = context
    End Sub

    Private _Items As List(Of SqlExecutionRequest)

    Public ReadOnly Property Items As List(Of SqlExecutionRequest)
        Get
            Return _Items
        End Get
    End Property

    ''' <summary>
    ''' Sets SchemaOnly and the requested dialect on the shared ParseOptions, transpiles each
    ''' statement after context values and parse variables are applied, and creates one request per
    ''' SQL string it yields; afterwards the earlier dialect is put back and SchemaOnly is reset to
    ''' False.
    ''' </summary>
    Public Sub CalculateSqlRequests(sqlDialect As SqlDialect)

        Dim now As Date = Date.Now
        Dim code As New List(Of SqlExecutionRequest)

        Dim sqlDecharge As SqlDialect = TranspilingContext.ParseOptions.SqlDialect
        TranspilingContext.ParseOptions.SchemaOnly = Me.ReadOnlySchema
        TranspilingContext.ParseOptions.SqlDialect = sqlDialect
        For Each sentence As IStatement In Me.Sentences.EmptyIfNull
            Dim statement As IStatement = ApplyParseVariables(sentence.ApplyValues(TranspilingContext))
            For Each sqlText As String In statement.Transpile(TranspilingContext)
                Dim req As New SqlExecutionRequest(Me, sqlText, sqlDialect)
                code.Add(req)
            Next
        Next
        TranspilingContext.ParseOptions.SchemaOnly = False
        TranspilingContext.ParseOptions.SqlDialect = sqlDecharge

        ParseTimeSpan = now.Subtract(Me.CreationDate)

        ' Each call replaces Items entirely instead of appending.
        _Items = code
    End Sub
    ''' <summary>
    ''' The parse variables (ParseOptions.Variables: an API's path variables, @USER) the statement names are put
    ''' in place of their names, the newest of each name, before its SQL is made.
    ''' </summary>
    Private Function ApplyParseVariables(statement As IStatement) As IStatement
        Dim renreVo = statement.RenreVo
        ' Variables are grouped by name without a leading @, ignoring case, and only the first of
        ' each group in list order is kept; for example "@USER" and "user" form one group, and it
        ' is used when "@user" appears anywhere in the text, including inside a longer name such
        ' as "@USERID".
        Dim used = (TranspilingContext.ParseOptions?.Variables).EmptyIfNull.SkipNulls.
            GroupBy(Function(v) v.Name.TrimStart("@"c), StringComparer.OrdinalIgnoreCase).Select(Function(g) g.First).
            Where(Function(v) renreVo.Contains("@" & v.Name.TrimStart("@"c), StringComparison.OrdinalIgnoreCase)).ToList
        If used.Count = 0 Then Return statement
        Return used.ToExpressionDictionary.ApplyValues(statement.Cast(Of ScriptNode)).ToStatement
    End Function

    Public Property IgnoreMaxRowsLimit As Boolean = False

    Public ReadOnly Property MaxRows As Integer?
        Get
            ' IgnoreMaxRowsLimit takes precedence over any row limit set on the context.
            If Me.IgnoreMaxRowsLimit Then Return Nothing
            Return (Me.TranspilingContext?.MaxRows).NullIfZero
        End Get
    End Property

    Public ReadOnly Property Timeout As Integer?
        Get
            Return Me.TranspilingContext?.Timeout
        End Get
    End Property

    Public ReadOnly Property Catalogs As IEnumerable(Of ICatalog)
        Get
            Return (Me.TranspilingContext?.Catalogs).EmptyIfNull
        End Get
    End Property

    Public Property RecordsAffected As Integer?

    Public ReadOnly Property CatalogQuery As ICommonCatalog
        Get
            ' The catalog attached to the query wins; otherwise it is looked up by CatalogName
            ' among the context catalogs.
            If IsSigleQueryFromCatalog Then
                Dim consulta As ISydadexConsulta = Me.Sentences.Single
                If consulta.Catalog IsNot Nothing Then
                    Return consulta.Catalog
                End If
                Return Me.Catalogs?.GetCatalogByName(consulta.CatalogName)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property SQL As String
        Get
            Return Me.Items.EmptyIfNull.Select(Function(s) New With {s, .code = s.Sql}).Select(Function(a) a.code).JoinSpacedLines
        End Get
    End Property

    Public ReadOnly Property SqlInfo As String
        Get
            Dim info As New StringBuilder
            Dim catalog As ICommonCatalog = CatalogQuery
            ' When the catalog returns a URL for this text, the SQL downloaded from that server is
            ' returned with the URL as a comment, and the local items are not listed.
            Dim url As Uri = catalog.GetSqlUrl(RenreVo)
            If url IsNot Nothing Then
                info.AppendLine(catalog.GetSqlUrl(RenreVo).TryDownloadStringFromServer(HttpMethod.Get))
                info.AppendLine()
                info.AppendLine(Language.Literals.StatementGeneratedOnTheServer.CommentSql)
                info.AppendLine(url.ToString.CommentSql)
                Return info.ToString
            End If
            For Each std As SqlExecutionRequest In Me.Items
                ' Only items that actually started are described.
                If std.StartDate IsNot Nothing Then info.AppendLine(std.SqlInfo)
            Next
            Return info.ToString
        End Get
    End Property

    Public ReadOnly Property Duration As TimeSpan
        Get
            If EndDate IsNot Nothing Then
                Return EndDate.Value.Subtract(StartDate.Value)
            End If
        End Get
    End Property

    Public ReadOnly Property RenreVoInfo As String
        Get
            Dim info As New StringBuilder
            info.AppendLine(Me.RenreVo)
            info.AppendLine()
            info.AppendLine(Me.CommentInfo)
            Return info.ToString
        End Get
    End Property

    Public ReadOnly Property CommentInfo As String
        Get

            Dim info As New StringBuilder
            ' Builds SQL comment lines: the time in whole milliseconds, then start, end, total
            ' seconds and row count as far as the request got, and the error message framed by
            ' ERROR markers.
            info.AppendLine(String.Format(Language.Literals.DoubleHyphenSqlGenerationTimeColonParameterMs, Me.ParseTimeSpan.TotalMilliseconds.ToInt))
            If StartDate Is Nothing Then
                info.AppendLine(Language.Literals.DoubleHypensQueryExecutionHasNotStarted)
            Else
                info.AppendLine(String.Format(Language.Literals.DoubleHyphenStartTimeColonParameter, If(Me.StartDate.HasValue, Me.StartDate.Value.ToIsoFormatWithTime, String.Empty)))
                If EndDate Is Nothing Then
                Else
                    info.AppendLine(String.Format(Language.Literals.DoubleHyphenEndTimeColonParameter, If(EndDate.HasValue, EndDate.Value.ToIsoFormatWithTime, String.Empty)))
                    info.AppendLine(String.Format(Language.Literals.DoubleHyphenTotalTimeColonParameterSeconds, Me.Duration.TotalSeconds))
                    If Me.RecordsAffected IsNot Nothing Then
                        info.AppendLine(String.Format(Language.Literals.DoubleHyphenNumberOfRecordsColonParameter, Me.RecordsAffected))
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

    Public Function ExecuteQuery(dataUrl As Uri) As DataTable
        ' No dialect is passed here, so CalculateSqlRequests and SetSqlDialect both get Nothing.
        Return Me.ExecuteQuery(Function() dataUrl.DownloadDataTable(Me), Nothing)
    End Function

    Public Function ExecuteQuery(ds As IDataSource, logger As Logger) As DataTable
        Return Me.ExecuteQuery(Function() DataExecutionHandler.Create(ds, Nothing).ExecuteQuery(Me, logger), ds.Dialect)
    End Function

    Private Function ExecuteQuery([action] As Func(Of DataTable), sqlDialect As SqlDialect) As DataTable
        Dim dt As DataTable = Me.Execute([action], sqlDialect)

        dt.SetSqlDialect(sqlDialect)

        ' The row count of the returned table is kept as RecordsAffected, which CommentInfo later
        ' prints.
        Me.RecordsAffected = dt.Rows.Count
        If IsSigleQueryFromCatalog Then

            Dim consulta As ISydadexConsulta = Me.Sentences.Single
            If consulta.Catalog Is Nothing Then
                ' Stores the resolved catalog on the query so later CatalogQuery reads find it
                ' directly.
                consulta.Catalog = Me.CatalogQuery
            End If
            dt.UpdateExtendedPropertiesFrom(consulta)
        End If
        Return dt
    End Function

    Public Function ExecuteNonQuery(ds As IDataSource, logger As Logger) As Integer?
        Me.RecordsAffected = Execute(Function() DataExecutionHandler.Create(ds, Nothing).ExecuteNonQuery(Me, logger), ds.Dialect)
        Return Me.RecordsAffected
    End Function

    Private Function Execute(Of T)([action] As Func(Of T), sqlDialect As SqlDialect) As T
        CalculateSqlRequests(sqlDialect)
        ' Throws before StartDate is set, so a request with no SQL stays Waiting and is never
        ' added to BagExecuting.
        If Me.Items.IsEmpty Then Throw New SydadexException(String.Format(Language.Literals.AnErrorOccurredWhileParsingColonParameter, Me.RenreVo))
        Try
            Me.StartDate = Date.Now
            BagExecuting.TryAdd(Me)
            RaiseExecutionStatusChanged()

            ' Pending bulks run inside the Try, so an exception escaping them is recorded in
            ' Exception like a failure of the action.
            BulkPendings()

            Return [action].Invoke
        Catch ex As Exception
            Me.Exception = ex
            ' The exception is kept for Status and CommentInfo, then rethrown unchanged to the
            ' caller.
            Throw
        Finally
            TotalQueriesExecuted += 1
            ' EndDate is set even on failure, so IsEnded and Duration work for failed runs as
            ' well.
            Me.EndDate = Date.Now
            BagExecuting.TryRemove(Me)

            RaiseExecutionStatusChanged()

        End Try
    End Function

    Private Sub BulkPendings()
        'Lanza los BLK Pendings:
        Dim ctx As EngineContext = TranspilingContext
        Dim logger As Logger = ctx.CurrentLogger
        ' The list is taken and cleared on the context before the loop, so a pending bulk is
        ' handled by one execution only; entries whose table resolves to Nothing, or all entries
        ' when there is no logger, are dropped without a bulk.
        Dim pendings As IEnumerable(Of PendingBulk) = ctx.PendingBulks.EmptyIfNull
        ctx.PendingBulks = Nothing
        For Each pend As PendingBulk In pendings
            Dim table As DataTable = pend.Table.Table(ctx)
            If table Is Nothing OrElse logger Is Nothing Then
                Continue For
            End If
            logger.LogTask(Sub() table.BulkInto(pend.MaterializedName, ctx), $"BULK INTO {pend.MaterializedName}".NoTranslate)
        Next
    End Sub

    ''' <summary>
    ''' Only records the exception, turning Status to Error; returning it lets a caller write Throw
    ''' Cancel(ex).
    ''' </summary>
    Public Function Cancel(ex As Exception) As Exception
        Me.Exception = ex
        Return ex
    End Function

    ''' <summary>
    ''' Cancel the execution
    ''' </summary>
    Public Sub Cancel()
        For Each std As SqlExecutionRequest In _Items.EmptyIfNull
            Dim command As IExecutionCommand = std.Command
            ' Clearing Command after cancelling it means a second Cancel call skips that item.
            If command IsNot Nothing Then [Try](Sub() command.Cancel()) : std.Command = Nothing
        Next
    End Sub

    Private Shared Sub RaiseExecutionStatusChanged()
        ' The event carries IsBusy as it is when raised, after BagExecuting was updated.
        RaiseEvent IsBusyChanged(IsBusy)
    End Sub

    Public Sub Archive()
        Bag.TryRemove(Me)
    End Sub


    Public ReadOnly Property IsArchived As Boolean
        Get
            ' Requests never added to Bag, because SaveAllLogsInMemory was False, report as
            ' archived from the start.
            Return Not Bag.Keys.Contains(Me)
        End Get
    End Property

    Public ReadOnly Property IsAnonymousRequest As Boolean
        Get
            ' Matches "@USER" exactly and case-sensitively; the request counts as anonymous when
            ' no such variable exists or its expression is a database null.
            Dim user As ISqlVariable = (Me.TranspilingContext?.ParseOptions?.Variables).EmptyIfNull.Where(Function(v) v.Name = "@USER").SingleOrDefault
            Return user Is Nothing OrElse user.Expression.IsDbNull
        End Get
    End Property

    Private ReadOnly Property IsSigleQueryFromCatalog As Boolean
        Get
            ' True only when there is exactly one statement, it is an ISydadexConsulta, and
            ' IsCatalogQuery is set; CatalogQuery and ExecuteQuery rely on this before calling
            ' Single.
            Return Me.Sentences.Count = 1 AndAlso TypeOf Me.Sentences.Single Is ISydadexConsulta AndAlso Me.Sentences.Single.Cast(Of ISydadexConsulta).IsCatalogQuery
        End Get
    End Property

End Class
