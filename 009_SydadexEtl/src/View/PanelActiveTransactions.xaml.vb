' Shows a dialog listing the active transactions of a project's database. The list is loaded by
' running the RenreVo query through the project's execution handler as a background task. Loading
' the panel applies the start view, and the SelectedView setter runs the query the first time the
' transactions view is shown while there is neither a table nor an error. ExecuteQuery keeps the
' latest action for each view, so results from an older run that finishes late are dropped, and it
' restores the selected row by session_id after each reload. The selected row feeds the details
' dictionary, the statement rectangle and the kill-session command, which reloads the list after a
' successful KILL.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports Sydadex.Etl.Model
Imports Sydadex.Sql
Imports DorsaVel
Imports DevExpress.Xpf.Grid
Imports DorsaVel.Paneles
Namespace Sydadex.Etl.View
Public Class PanelActiveTransactions
    Inherits PanelBase

    Public Property SelectedView As PanelActiveTransactionsViews
        Get
            Return _SelectedView
        End Get
        Set
            _SelectedView = Value
            ' The query loads only once here: switching back to Transactions later keeps the shown
            ' table or error, and the re-execute command must be used to refresh.
            If Value = PanelActiveTransactionsViews.Transactions AndAlso DataTable Is Nothing AndAlso DataTableException Is Nothing Then ExecuteQuery()
        End Set
    End Property
    Private _SelectedView As PanelActiveTransactionsViews

    Public Property RenreVo As String
    Public ReadOnly Property SQL As String
        Get
            ' The transpiled text is cached in _Sql and built only while the Sql view is selected.
            ' A failure is cached too, as the full stack trace turned into SQL comments, so it is
            ' not retried.
            If SelectedView = PanelActiveTransactionsViews.Sql AndAlso _Sql.IsNullOrEmpty Then
                Try
                    _Sql = RenreVo.ToStatements(Nothing).Transpile(CType(Nothing, EngineContext)).JoinSpacedLines

                Catch ex As Exception
                    _Sql = ex.FullStackTrace.CommentSql
                End Try
            End If

            Return _Sql
        End Get
    End Property
    Private _Sql As String

    Public ReadOnly Property AllowReexecuteQuery As Boolean
        Get
            ' Re-execution is offered only in the transactions view; the Sql view only shows the
            ' transpiled text.
            Return SelectedView.IsIn({PanelActiveTransactionsViews.Transactions})
        End Get
    End Property

    Public Property SelectedItem As DataRowView
    Public Shadows ReadOnly Property SelectedValues As Dictionary(Of String, Object)
        Get
            If SelectedItem Is Nothing Then Return Nothing
            ' Keys are column names split at capitals and separators, with the first letter
            ' capitalized. Values are formatted with a Nothing format. The full_batch and
            ' current_statement columns are left out.
            Return SelectedItem.Row.Table _
                .ColumnNames _
                .Where(Function(colName) Not colName.IsIn(TransactionIgnoreColumns)) _
                .Select(Function(colName) New With {colName, .displayText = colName.SepararPorMayuscula().SepararPorGuionesYEspacios.CapitalizeFirstLetter}) _
                .Select(Function(a) New With {a, .value = SelectedItem(a.colName)}) _
                .Select(Function(a) New With {a, .displayValue = CStr(Nothing).ApplyFormatTo(a.value)}) _
                .Select(Function(a) New KeyValuePair(Of String, Object)(a.a.a.displayText, CObj(a.displayValue))) _
                .ToDictionary
        End Get
    End Property

    Public ReadOnly Property SelectedRect As System.Drawing.Rectangle
        Get
            ' Nothing here yields a Rectangle with every field zero.
            If SelectedItem Is Nothing Then Return Nothing
            ' X is the last-line length of the text before start_offset minus one, and Y is that
            ' text's line count minus one. The end is taken the same way from the text up to the
            ' statement's end, clamped to the batch length. For a one-line batch "SELECT 1; SELECT
            ' 2" with start_offset 10 and statement_length 8, this gives X 9, Y 0, width 17 - 9 +
            ' 1 = 9 and height 0.
            Dim selectedTextStart = SelectedItem.Row.Field(Of Integer)(SydadexViews.Transactions.start_offset.ToString)
            Dim selectedTextLen = SelectedItem.Row.Field(Of Long)(SydadexViews.Transactions.statement_length.ToString)
            Dim sql = SelectedItem.Row.Field(Of String)(SydadexViews.Transactions.full_batch.ToString)
            Dim partes = sql.Substring(0, selectedTextStart).Lines.ToList
            Dim lineaInicio = partes.Count - 1
            Dim colmnInicio = partes.Last.Length - 1
            Dim partesFin = sql.Substring(0, CInt(Math.Min(sql.Length, selectedTextStart + selectedTextLen))).Lines.ToList
            Dim lineaFin = partesFin.Count - 1
            Dim colmnFin = partesFin.Last.Length - 1

            Return New System.Drawing.Rectangle(colmnInicio, lineaInicio, colmnFin - colmnInicio + 1, lineaFin - lineaInicio)
        End Get
    End Property

    Public Property DataTableException As Exception
    Public Property DataTable As DataTable
    Public Property IsExecutingTransactionsQuery As Boolean

    Public ReadOnly Property Project As Proyecto
    Public ReadOnly Property ExecutionOptions As ProjectExecutionOptions

    ''' <summary>
    ''' This constructor is private, so panels are created only through Show. The data context is a
    ''' Clon built over this panel, and ExecuteQuery casts it back to run the query through its
    ''' RunTask.
    ''' </summary>
    Private Sub New(executionOptions As ProjectExecutionOptions)
        MyBase.New(ValmeZo.Language.Literals.ActiveTransactions)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        _StartView = PanelActiveTransactionsViews.Transactions
        _RenreVo = SydadexViewName.Transactions.SelectAllSql(Nothing)

        _Project = executionOptions.Project
        _ExecutionOptions = executionOptions

        MostrarBtnAceptar = False
        MostrarBtnCancelar = False

        StartSize = New Size(900, 560)
        DataContext = New Clon(Me)
    End Sub

    Private _StartView As PanelActiveTransactionsViews

    Private Sub PanelBase_Loaded(sender As Object, e As RoutedEventArgs)
        ' The view is set here rather than in the constructor, so the first query starts once the
        ' panel has loaded.
        SelectedView = _StartView
        Me.NotifySomePropertiesMightHaveChanged()
    End Sub

    Public ReadOnly Property ShowExceptionCommand As Comando = New Comando(Sub(ex As Exception) PanelTexto.Show(ex.FullStackTrace, True))
    Public Property ExecuteQueryCommand As Comando = New Comando(Sub() ExecuteQuery())
    ''' <summary>
    ''' Enabled only while a row is selected, because KillSession reads its session_id.
    ''' </summary>
    Public ReadOnly Property KillSessionCommand As Comando = New Comando(Sub() KillSession(), Function() SelectedItem IsNot Nothing)

    Private Sub SetDataTable(view As PanelActiveTransactionsViews, dt As DataTable, exception As Exception, isExecuting As Boolean)
        ' Only the transactions view holds a table; calls for other views change nothing. The
        ' selection is cleared because rows of the old table no longer apply.
        If view = PanelActiveTransactionsViews.Transactions Then
            DataTable = dt
            DataTableException = exception
            SelectedItem = Nothing
            IsExecutingTransactionsQuery = isExecuting
        End If
    End Sub

    ''' <summary>
    ''' Holds the latest action started for each view. ExecuteQuery compares against it to discard
    ''' results from a run that was superseded while it was being awaited.
    ''' </summary>
    Private CurrentExecutingAction As New Dictionary(Of PanelActiveTransactionsViews, ExecuteSydadexEtlCodeAction)

    Private Async Sub ExecuteQuery()
        If ExecutionOptions.CreateExecutionHandler.CheckAndNotifyCanExecute Then
            Dim view = SelectedView
            ' The session id is read before SetDataTable clears SelectedItem, so the row can be
            ' found again after the reload.
            Dim idSelected As Short? = SelectedItem?.Row(SydadexViews.Transactions.session_id.ToString)
            SetDataTable(view, Nothing, Nothing, True)

            Dim exception As Exception = Nothing
            Dim action = New ExecuteSydadexEtlCodeAction(RenreVo, SelectedView.ToString)
            CurrentExecutingAction(view) = action
            Try
                ' Errors from the run are kept and shown through DataTableException instead of
                ' escaping from this Async Sub.
                Await DirectCast(DataContext, Clon).RunTask(Sub() ExecutionOptions.CreateExecutionHandler.CreateEngineContext.Execute(action))
            Catch ex As Exception
                exception = ex
            End Try
            ' If another ExecuteQuery started in the meantime, its action replaced this one. This
            ' result is then dropped, and the newer run's executing state is left in place.
            If CurrentExecutingAction(view) Is action Then
                CurrentExecutingAction(view) = Nothing
                SetDataTable(view, action.Tables?.FirstOrDefault, exception, False)
                Me.NotifySomePropertiesMightHaveChanged()
                If idSelected.HasValue Then
                    ' Match on session_id in the new table. If that session has ended, the
                    ' selection stays Nothing.
                    SelectedItem = DataTable?.DataRows.FirstOrDefault(Function(row) row(SydadexViews.Transactions.session_id.ToString) = idSelected.Value)?.DataRowView
                    Me.NotifySomePropertiesMightHaveChanged()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' These long SQL text columns are kept out of both the grid and the details dictionary.
    ''' </summary>
    Private ReadOnly TransactionIgnoreColumns As String() = {SydadexViews.Transactions.current_statement.ToString, SydadexViews.Transactions.full_batch.ToString}
    Private Sub KillSession()
        Dim id = SelectedItem.Row(SydadexViews.Transactions.session_id.ToString)
        ' The KILL runs through a dialog on an engine context created from the project. Only a
        ' Correct status triggers a reload.
        If PanelEjecucion.ShowDialog($"KILL {id}".NoTranslate, Project.CreateEngineContext) = ExecutionStatus.Correct Then
            ExecuteQuery()
        End If
    End Sub

    Private Sub GridControl_AutoGeneratingColumn(sender As Object, e As AutoGeneratingColumnEventArgs)
        ' Cancelled columns are never added to the grid. The remaining columns get the shared
        ' formatting and are visible only if they are in the list below.
        If e.Column.FieldName.IsIn(TransactionIgnoreColumns) Then
            e.Cancel = True
            Return
        End If
        Dim Grid = DirectCast(sender, GridControl)
        e.Column.DarFormato(Grid)
        e.Column.Visible = e.Column.FieldName.IsIn({
    SydadexViews.Transactions.login_name.ToString,
    SydadexViews.Transactions.session_id.ToString,
    SydadexViews.Transactions.status.ToString,
    SydadexViews.Transactions.log_kb_used.ToString,
    SydadexViews.Transactions.wait_type.ToString,
    SydadexViews.Transactions.wait_seconds.ToString,
    SydadexViews.Transactions.command.ToString,
    SydadexViews.Transactions.request_start_time.ToString,
    SydadexViews.Transactions.current_statement.ToString})
    End Sub

    Public Shared Shadows Sub Show(executionOptions As ProjectExecutionOptions)
        ' Shadows the base Show, so callers must pass execution options to open the dialog.
        Call New PanelActiveTransactions(executionOptions).ShowDialog()
    End Sub


End Class
End Namespace
