Imports Crono
Imports Sydadex.Sql

Public MustInherit Class EngineAction : Implements IShortDescription, IWithSourceLocation, ITextMessage

    ''' <summary>
    ''' Runs the action. Actions that write to a CronoLogger of their own override the second form.
    ''' </summary>
    Public Overridable Sub Invoke(engine As EngineContext)
        Invoke(engine, New CronoLogger(engine))
    End Sub

    Protected Overridable Sub Invoke(engine As EngineContext, logger As CronoLogger)
        Throw New NotImplementedException(Me.GetType.Name)
    End Sub

    ''' <summary>
    ''' Ubicacion del archivo .sql fuente original.
    ''' </summary>
    Public Property SourceFileLocation As ISharedLocation Implements IWithSourceLocation.SourceFileLocation

    <NoSerialize> Public Property StartExecutionDate As Date
    <NoSerialize> Public Property EndExecutionDate As Date?
    ''' <summary>Code of the calendar event the action stands for (EventEntity, NorterenEvent).</summary>
    Public Property EventCode As String

    ''' <summary>
    ''' Tiempo de ejecución total de la acción, selecciona diferente formas de calcular la duracion apropiada:
    ''' Si se esta ejecutando, calcula la duracion hasta el momento, si ha terminado calcula la duracion de la ejecucion.
    ''' </summary>
    <NoSerialize> Public ReadOnly Property Duration As TimeSpan
        Get
            ' While running, this measures to the current time. For example, a start at 10:00:00
            ' read at 10:00:05 gives 5 s. If StartExecutionDate was never set, it is measured from
            ' Date's default value.
            Return If(EndExecutionDate.HasValue, EndExecutionDate.Value.Subtract(StartExecutionDate), Date.Now.Subtract(StartExecutionDate))
        End Get
    End Property
    <NoSerialize> Public ReadOnly Property IsError As Boolean
        Get
            Return Status = ExecutionStatus.Error
        End Get
    End Property
    <NoSerialize> Public Property IsCanceled As Boolean
    ''' <summary>
    ''' Intenta cancelar la ejecución de la acción y sus subacciones.
    ''' La cancelación es un procedimiento lento que requiere de varios pasos intermedios,
    ''' solicitar que se deje de actuar, detener efectivamente la ejecución y finalmente terminar de cancelar (sin terminar de manera natural).
    ''' </summary>
    Public Overridable Sub Cancel()
        ' The flag is set only on unfinished actions, but the cascade to called actions and SQL
        ' requests and the status event always run.
        If Not IsFinished Then
            IsCanceled = True
        End If
        For Each called As EngineAction In CalledActions
            called.Cancel()
        Next
        For Each req As ExecutionAction In RenreVoRequests
            req.Cancel()
        Next
        RaiseStatusChanged()
    End Sub
    Public Function LogFile(engine As EngineContext) As IO.FileInfo
        Dim stdName = $"{Device.ComputerName} {StartExecutionDate.IsoDateForFilename} ({ToString()})"
        Dim logDir As IO.DirectoryInfo = engine.ActualLogDirectory()
        ' Returns Nothing when there is no log directory, and callers must allow for that.
        If logDir Is Nothing Then Return Nothing
        Return logDir.Combine(stdName & ".txt")
    End Function
    Public Event StatusChanged(action As EngineAction, status As ExecutionStatus)
    Private Sub RaiseStatusChanged()
        RaiseEvent StatusChanged(Me, Status)
    End Sub
    <NoSerialize> Public Property ParentAction As EngineAction
    <NoSerialize> ReadOnly Property RootAction As EngineAction
        Get
            ' Walks ParentAction, which is a separate property from Parent. An action with no
            ' ParentAction is its own root.
            Return (ParentAction?.RootAction).IfIsNull(Me)
        End Get
    End Property
    Public Sub AddCalledAction(calledAction As EngineAction)
        CalledActions.Add(calledAction)
        ' The logger observer is refreshed from the root so the newly called action's messages are
        ' picked up. This does nothing if the root has no observer.
        RootAction.RefreshLoggerObserverSubscribedActions()
    End Sub
    ''' <summary>
    ''' Acciones llamadas a través de 'CALL' en la ejecución. Es importante identíficar si una acción fue o no llamada ya que pueden ser llamadas más
    ''' de una vez y coincidir en su ejecucion o quedar en bucles infinitos.
    ''' </summary>
    <NoSerialize> Public Property CalledActions As New List(Of EngineAction)
    <NoSerialize> ReadOnly Property AllActions As IEnumerable(Of EngineAction)
        Get
            ' Distinct drops an action that was called more than once. The result includes this
            ' action and is ordered by start time.
            Return CalledActions.Distinct.AllRecursive(Function(a) a.CalledActions).ConcatOne(Me).OrderBy(Function(a) a.StartExecutionDate).ToList
        End Get
    End Property
    Public Function AllExceptions() As IEnumerable(Of Exception)
        ' One exception can be stored on several actions, so duplicates are removed. Actions
        ' without an exception are skipped.
        Return AllActions.Select(Function(a) a.Exception).Distinct.SkipNulls.ToList
    End Function

    <NoSerialize> Public Property Status As ExecutionStatus
        Get
            ' Cancelling is never stored: it is reported only while the action is flagged as
            ' canceled and the stored status is still Executing. Any other stored status is
            ' returned unchanged, even when canceled.
            If IsCanceled AndAlso _status = ExecutionStatus.Executing Then
                Return ExecutionStatus.Cancelling
            Else
                Return _status
            End If
        End Get
        Set(value As ExecutionStatus)
            ' Cancelling is derived from IsCanceled, so assigning it directly is rejected. Set
            ' Correct or Error to end a canceled run.
            If value = ExecutionStatus.Cancelling Then Throw New NotExpectedException
            _status = value
            ' The event is raised on every assignment, even when the value has not changed.
            RaiseStatusChanged()
        End Set
    End Property
    <NoSerialize> Public ReadOnly Property IsFinished As Boolean
        Get
            ' Only Correct and Error count as finished. Waiting, Executing and Cancelling do not,
            ' so a canceled action stays unfinished until a final status is set.
            Return Status = ExecutionStatus.Correct Or Status = ExecutionStatus.Error
        End Get
    End Property
    <NoSerialize> Public ReadOnly Property IsCompletedSuccefully As Boolean
        Get
            Return Status = ExecutionStatus.Correct
        End Get
    End Property

    <NoSerialize> Public Property Exception As Exception
    <NoSerialize> Public ReadOnly Property ExceptionMessage As String
        Get
            Return Exception?.RelevantException?.Message
        End Get
    End Property
    Public Sub ForgetSubActions()
        _SubActions = Nothing
    End Sub
    Protected Overridable Function CreateActions() As IEnumerable(Of EngineAction)
        Return {}
    End Function
    Public Function SubActions() As IEnumerable(Of EngineAction)
        ' Sub-actions are built once and cached until ForgetSubActions resets them to Nothing.
        If _SubActions Is Nothing Then
            _SubActions = CreateActions.ToList
            RefreshLoggerObserverSubscribedActions()
        End If
        Return _SubActions
    End Function
    Private _SubActions As IEnumerable(Of EngineAction)
    Public Event NewSubActionAdded(addedAction As EngineAction)
    Protected Sub AddSubAction(action As EngineAction)
        ' Setting Parent runs SetChilds, which calls SubActions() on the added action. That
        ' creates its sub-actions lazily and re-links them, recursively down the tree.
        action.Parent = Me
        ' Builds a new list each time, so a list already returned by SubActions() does not include
        ' the added action.
        _SubActions = _SubActions.ConcatOne(action).ToList
        RaiseEvent NewSubActionAdded(action)
    End Sub
    ''' <summary>
    ''' Pueden ser cargadas sub acciones durante la ejecución, esta rutina es infalible y crea la relación padre/hijo de manera transparente, además de invocar eventos.
    ''' </summary>
    Friend Sub AddSubActions(actions As IEnumerable(Of EngineAction))
        actions.ForEach(Sub(a) AddSubAction(a))
    End Sub
    <NoSerialize> Public ReadOnly Property AreSubActionsLoaded As Boolean
        Get
            Return _SubActions IsNot Nothing
        End Get
    End Property

#Region "Estilos de texto (MessageStyle)"

    <NoSerialize> Property Text As String Implements ITextMessage.Text
        Get
            Return Me.ToString
        End Get
        Set(value As String)
            ' Text is derived from ToString, so assigning it throws.
            Throw New NotImplementedException
        End Set
    End Property

    <NoSerialize> Public Property Style As MessageStyle Implements ITextMessage.Style
        Get
            If Status = ExecutionStatus.Error Then
                Return MessageStyle.Colored_Error
            ElseIf Status = ExecutionStatus.Correct Then
                Return MessageStyle.Colored_Success
            Else
                Return MessageStyle.Default_
            End If
        End Get
        Set(value As MessageStyle)
            ' Style is derived from Status, so assigning it throws.
            Throw New NotImplementedException
        End Set
    End Property

#End Region

    Public Function ActionDescription() As String
        Dim sb As New Text.StringBuilder

        sb.Append(ShortDescription)
        ' Durations are left out under testing so the text does not depend on timing.
        If IsFinished And Sydadex.Sql.CurrentDomain.IsTesting = False Then
            ' Seconds are rounded to one decimal, so 12.345 is shown as "(12.3 s.)".
            sb.Append(" (# s.)".ReplaceNumeral(Duration.TotalSeconds.RoundDouble(1)))
            If Not IsCompletedSuccefully Then sb.Append(" - ERROR")
        ElseIf Status = ExecutionStatus.Executing Then
            sb.Append(" - EXECUTING")
        End If
        sb.AppendLine()

        ' Calling SubActions() here creates any sub-actions not yet loaded. Each one is described
        ' recursively and indented.
        For Each sub_ As EngineAction In SubActions()
            sb.AppendLine(sub_.ActionDescription.Tabulado)
        Next

        Return sb.ToString
    End Function

    Public Overridable Function LogAction() As EngineAction
        ''Las acciones que se deban loguear sin importar donde se ejecuten y su estado resumido con literales de ser mandatorio.
        Return Me
    End Function

    Public Function LogYamlFile(engine As EngineContext, Optional includeConsoleOutput As Boolean = True) As LogYamlFile
        Dim content = LogContent(engine, includeConsoleOutput:=includeConsoleOutput)
        Dim yaml As New LogYamlFile(content)

        yaml.AddDeviceInformation()
        ' Status, duration and error come from LogAction, which overrides may redirect, while
        ' StartDate and the content come from this action.
        yaml.AddYamlValue("Status", LogAction.Status.ToString)
        If Not CurrentDomain.IsTesting Then
            yaml.AddYamlValue("StartDate", StartExecutionDate.NeutralDate)
            If LogAction.IsFinished Then
                yaml.AddYamlValue("Duration", LogAction.Duration.TotalSeconds.RoundDouble(1))
                If LogAction.ExceptionMessage IsNot Nothing Then
                    yaml.AddYamlValue("ERROR", LogAction.ExceptionMessage)
                End If
            End If
        End If
        Return yaml
    End Function
    Private Function LogContent(engine As EngineContext, includeConsoleOutput As Boolean) As String
        Dim sb As New Text.StringBuilder
        sb.AppendLineUnderlined(Language.Literals.SummaryColon)
        sb.Append(ActionDescription)
        sb.AppendLine()
        If includeConsoleOutput Then
            sb.AppendLineUnderlined(Language.Literals.ConsoleOutputColon)
            For Each msg In AllLogMessages
                For Each line In msg.Text.Lines
                    ' Under testing, "**" replaces the timestamp so output is repeatable.
                    Dim time As String = If(Sydadex.Sql.CurrentDomain.IsTesting, "**", msg.Date.NeutralDate)
                    sb.AppendLine($"{time} | {line}")
                Next
            Next
        End If
        If Exception IsNot Nothing Then
            sb.AppendLine()
            sb.AppendLineUnderlined(Language.Literals.ErrorColon)
            sb.AppendLine(Exception.FullStackTrace)
        End If

        Return sb.ToString
    End Function

#Region "DB"

    <NoSerialize> Public ReadOnly Property RenreVoInfo As String
        Get
            Return AllRenreVoRequests.OrderBy(Function(req) req.StartDate).Select(Function(req) New With {req, .code = req.RenreVoInfo}).Select(Function(a) a.code).JoinSpacedLines
        End Get
    End Property
    <NoSerialize> Public ReadOnly Property SQL As String
        Get
            Return AllExecutedSqlRequests.OrderBy(Function(req) req.StartDate).Select(Function(req) New With {req, .code = req.Sql}).Select(Function(a) a.code).JoinSpacedLines
        End Get
    End Property
    <NoSerialize> ReadOnly Property SqlInfo As String
        Get
            Try
                Return AllExecutedSqlRequests.EmptyIfNull.
                            OrderBy(Function(req) req.StartDate).
                            Select(Function(req) New With {req, .code = req.SqlInfo}).
                            Select(Function(a) a.code).JoinSpacedLines
            Catch ex As System.Exception
                ' If building the text fails, the error message is returned as a SQL comment
                ' instead of being thrown.
                Return ex.Message.CommentSql
            End Try
        End Get
    End Property

    <NoSerialize> ReadOnly Property AllRenreVoRequests As IEnumerable(Of ExecutionAction)
        Get
            Return AllActions.Select(Function(a) a.RenreVoRequests).SelectMany
        End Get
    End Property
    <NoSerialize> ReadOnly Property AllExecutedSqlRequests As IEnumerable(Of SqlExecutionRequest)
        Get
            ' Requests without Items count as empty, and only requests with a StartDate, which are
            ' the ones that started, are included.
            Return AllRenreVoRequests.Select(Function(req) req.Items.EmptyIfNull).SelectMany.
                                      Where(Function(req) req.StartDate.HasValue)
        End Get
    End Property
    <NoSerialize> ReadOnly Property AllLogMessages As List(Of LogMessage)
        Get
            Return AllActions.Select(Function(a) a.Logger.Messages).SelectMany.OrderBy(Function(msg) msg.Date).ToList
        End Get
    End Property
    <NoSerialize> Public Property RenreVoRequests As New List(Of ExecutionAction)
    ''' <summary>
    ''' Clave de ejecución (nombre de la consulta o storeProcedure ejecutado) 
    ''' </summary>
    <NoSerialize> Public Property QueryName As String

    Public Function ExecuteNonQuery(renreVo As String, engine As EngineContext) As Integer?
        Return ExecuteNonQuery(engine.Connection, renreVo, engine)
    End Function
    Public Function ExecuteNonQuery(ds As IDataSource, renreVo As String, engine As EngineContext) As Integer?
        Return ExtensionesDeDataSource.ExecuteNonQuery(ds, renreVo, engine)
    End Function
    ''' <summary>Runs the request's statements on the data source, logged in this action's Logger.</summary>
    Public Function ExecuteNonQuery(ds As IDataSource, request As RenreVoExecutionRequest, engine As EngineContext) As Integer?
        Return request.ExecuteNonQuery(ds, Me.Logger)
    End Function

    ''' <summary>
    ''' Cuando es ejecutada, y logueada en DB, contiene el Id de entrada de la tabla de log.
    ''' </summary>
    <NoSerialize> Public Property DbLogId As Long?
    ''' <summary>
    ''' La cantidad de filas devueltas por esta consulta
    ''' </summary>
    <NoSerialize> Public Property RowCount As Long?
    Private _LogTable As LogTableInfo
    <NoSerialize> Public Property LogTable As LogTableInfo
        Get
            ' When unset, the log table comes from Parent, so one value set on the root reaches
            ' every descendant linked through Parent. It does not follow ParentAction.
            Return If(_LogTable Is Nothing, Parent?.LogTable, _LogTable)
        End Get
        Set(value As LogTableInfo)
            _LogTable = value
        End Set
    End Property
    <NoSerialize> Public Overridable ReadOnly Property ShouldSaveLog As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Recursividad oculta
    ''' </summary>
    Protected Sub SetChilds()
        For Each act In SubActions()
            act.Parent = Me
        Next
    End Sub
    <NoSerialize> Public Property Parent As EngineAction
        Get
            Return _Parent
        End Get
        Set(value As EngineAction)
            _Parent = value
            SetChilds()
        End Set
    End Property

    ''' <summary>
    ''' Nothing is written when ShouldSaveLog is false or no log table is found up the Parent chain.
    ''' </summary>
    Friend Overridable Sub DbLogStart(engine As EngineContext)
        ''Si esta previsto el log en base de datos de la tabla de log principal, iniciar el log
        If ShouldSaveLog Then LogTable?.LogStart(Me)
    End Sub

    Protected Sub LoadLogTableIfRoot(engine As EngineContext)
        ''solo se carga si es la acción root.
        If Parent Is Nothing Then
            LogTable = engine.Connection.GetLogTableInfo()
            ' Re-links the sub-actions after the root receives its log table, so their inherited
            ' LogTable lookup reaches it.
            SetChilds()
        End If
    End Sub

    Friend Overridable Sub DbLogEnd()
        ''Si esta previsto el log en base de datos de la tabla de log principal, notificar resultados
        If ShouldSaveLog Then LogTable?.LogEnd(Me, Exception)
    End Sub

#End Region

    Private _status As ExecutionStatus = ExecutionStatus.Waiting
    <NoSerialize> Public ReadOnly Logger As New Logger

    ''' <summary>
    ''' Configura automáticamente las relaciones padre/hijo recursivamente.
    ''' La propiedad padre también puede tener efectos de borde (como logTable)
    ''' </summary>
    Dim _Parent As EngineAction

    <NoSerialize> Public Overridable ReadOnly Property ShortDescription As String Implements IShortDescription.ShortDescription
        Get
            Return Me.ToString
        End Get
    End Property

    Public Sub AddOnNewMessageHandler(onNewMessageDelegate As NewLogMessageHandler)
        LoggerObserver.SetIfNull(Function() New LoggerObserver(Me))
        LoggerObserver.AddHandler(onNewMessageDelegate)
    End Sub
    Public Sub RemoveOnNewMessageHandler(onNewMessageDelegate As NewLogMessageHandler)
        If LoggerObserver IsNot Nothing Then
            LoggerObserver.RemoveHandler(onNewMessageDelegate)
            If LoggerObserver.HandlersCount = 0 Then
                LoggerObserver.Dispose()
                LoggerObserver = Nothing
            End If
        End If
    End Sub
    Private LoggerObserver As LoggerObserver
    Private Sub RefreshLoggerObserverSubscribedActions()
        If LoggerObserver IsNot Nothing Then LoggerObserver.RefreshSubscribedActions()
    End Sub
    Public Overrides Function ToString() As String
        ' Returns the last dot-separated part of the type name, which is also used in log file
        ' names.
        Return Me.GetType.ToString.Split(".").Last
    End Function
    <NoSerialize>
    Public ReadOnly Iterator Property LoggedAncestors() As IEnumerable(Of EngineAction)
        Get
            Dim act As EngineAction = Me.Parent
            While act IsNot Nothing
                ' Starts at the parent, so this action itself is never yielded. Only ancestors
                ' with a DbLogId are returned, nearest first.
                If act.DbLogId.HasValue Then Yield act
                act = act.Parent
            End While
        End Get
    End Property

End Class
