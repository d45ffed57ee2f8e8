' Holds the bindable state of an SQL editor tab and routes user input into runs. The constructor
' creates the commands and attaches timer, project and editor handlers, which ClearResources
' removes. F5, F6 and the execute command all go through one Execute dispatcher that starts,
' cancels or clears a run. Setters raise PropertyChanged by name for the bound view.
' OnStatusChanged refreshes every status-derived property and stops the duration timer once a run
' is no longer executing.
Imports Sydadex.Sql
Imports ValmeZo
Imports DorsaVel
Imports System.Windows.Input
Imports System.Windows.Threading
Namespace Sydadex.Etl.View
Partial Public Class FileSQLViewModel
	Inherits FileViewModel

	Public Property ShowTabs As Boolean
		Get
			Return _ShowTabs
		End Get
		Set(ByVal value As Boolean)
			_ShowTabs = value
			RaisePropertyChanged("ShowTabs")
		End Set
	End Property

	Private _ShowTabs As Boolean

	Public Property SelectedTab As Wpf.Controls.TabsResultItem
		Get
			Return _SelectedTab
		End Get
		Set(ByVal value As Wpf.Controls.TabsResultItem)
			_SelectedTab = value
			RaisePropertyChanged("SelectedTab")
		End Set
	End Property

	Private _SelectedTab As Wpf.Controls.TabsResultItem

	Public Property SQL As String
		Get
			Return _SQL
		End Get
		Set(ByVal value As String)
			_SQL = value
			RaisePropertyChanged("SQL")
		End Set
	End Property

	''' <summary>
	''' SQL and RenreVo start empty rather than Nothing. UpdateSQL, each run and the throttled
	''' mid-run refreshes overwrite them.
	''' </summary>
	Private _SQL As String = String.Empty

	Public Property RenreVo As String
		Get
			Return _RenreVo
		End Get
		Set(ByVal value As String)
			_RenreVo = value
			RaisePropertyChanged("RenreVo")
		End Set
	End Property

	Private _RenreVo As String = String.Empty

	''' <summary>
	''' The icon and text of the last run's status, set on each status change (GetStatusIcon, GetStatusText).
	''' </summary>
	Public Property StatusIcon As System.Windows.Media.ImageSource
		Get
			Return _StatusIcon
		End Get
		Set(ByVal value As System.Windows.Media.ImageSource)
			_StatusIcon = value
			RaisePropertyChanged("StatusIcon")
		End Set
	End Property

	Private _StatusIcon As System.Windows.Media.ImageSource

	Public Property StatusText As String
		Get
			Return _StatusText
		End Get
		Set(ByVal value As String)
			_StatusText = value
			RaisePropertyChanged("StatusText")
		End Set
	End Property

	Private _StatusText As String

	''' <summary>
	''' Ticks every 50 ms to raise Duracion. ExecuteAsync starts it, and OnStatusChanged stops it.
	''' </summary>
	Private ReadOnly TimerEjecucion As New DispatcherTimer

	Public Property Tables As IEnumerable(Of DataTable)
		Get
			' A missing value reads as an empty array, so the count and sum helpers need no null
			' checks. The setter raises no notification; the count labels refresh through
			' OnStatusChanged.
			Return If(_Tables, New DataTable() {})
		End Get
		Set(ByVal value As IEnumerable(Of DataTable))
			_Tables = value
		End Set
	End Property

	Private _Tables As IEnumerable(Of DataTable)
	Public ReadOnly Property HasResult As Boolean
		Get
			Return Tables.Count > 0
		End Get
	End Property

	Public ReadOnly Property FileEditorSQL As FileEditorSQL
		Get
			Return _TabBase
		End Get
	End Property

	Public Overrides Function ToString() As String
		Return Nombre
	End Function

	Public Sub New(ByVal view As FileEditorSQL, ByVal read As Wpf.ReadFileOutput, ByVal app As App)
		MyBase.New(view, read, app)
		' Enabled only while the project has a current connection. OnConnectionChanged
		' re-evaluates it.
		EjecutarCommand = New Comando(Sub(o) Execute(), Function(o) PuedeEjecutar())
		VerSqlComando = New Comando(Sub(o) UpdateSQL())
		VerHistorialEjecucionCommand = New Comando(ValmeZo.Language.Literals.QueryHistory, Sub(o) Wpf.Paneles.PanelExecutionHistory.Show(AllRenreVoRequests()), Nothing)
		' Enabled only while RunningAction is executing. The status-change handler re-evaluates it
		' on the dispatcher.
		ShowExecutingQueryCommand = New Comando(ValmeZo.Language.Literals.ShowExecutingAction, Sub(o) RunningAction.ShowLog(), Function(o) RunningAction IsNot Nothing AndAlso RunningAction.Status = ExecutionStatus.Executing) With {.BindVisibility = True}
		TimerEjecucion.Interval = TimeSpan.FromMilliseconds(50)
		CustomCommands = {VerHistorialEjecucionCommand, ShowExecutingQueryCommand}
		AddHandler TimerEjecucion.Tick, AddressOf ActualizarTiempoEjecucion

		AddHandler app.Proyecto.ConnectionChanged, AddressOf OnConnectionChanged
		AddHandler view.PreviewKeyDown, AddressOf OnEditorKeyDown
		AddHandler view.Editor.PreviewKeyDown, AddressOf OnEditorKeyDown
		AddHandler view.IsSelectedChanged, AddressOf OnEditorIsSelectedChanged
		AddHandler view.NumRegistrosVisiblesChanged, AddressOf OnEditorVisibleRowCountChanged
	End Sub

	Private Sub OnEditorKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
		' F5 runs the code and F6 shows statistics, and both need a connection. Setting Handled
		' marks the routed event as consumed, so handlers attached normally further along its
		' route are skipped.
		If e.Key = Key.F5 AndAlso PuedeEjecutar() Then
			Execute()
			e.Handled = True
		ElseIf e.Key = Key.F6 AndAlso PuedeEjecutar() Then
			ShowStatistics()
			e.Handled = True
		End If
	End Sub

	Private Sub OnEditorVisibleRowCountChanged(ByVal sender As Object, ByVal e As EventArgs)
		RaisePropertyChanged("NumRegistrosVisibles")
	End Sub

	Private Sub OnConnectionChanged(p As Proyecto, e As ProjectConnectionChangedEventArgs)
		EjecutarCommand.RaiseCanExecuteChanged()
	End Sub

	''' <summary>
	''' Raises the count labels along with Status because they depend on Tables, which is set
	''' without notification. The icon and text are then recomputed from the new Status.
	''' </summary>
	Private Sub OnStatusChanged()
		RaisePropertyChanged("Status")
		RaisePropertyChanged("NumColumnas")
		RaisePropertyChanged("NumRegistros")
		RaisePropertyChanged("NumRegistrosVisibles")
		StatusIcon = GetStatusIcon()
		RaisePropertyChanged("HeaderIcon")
		StatusText = GetStatusText()

		' For example, a run that finishes as Correct stops the timer, which freezes Duracion at
		' its final value.
		If TimerEjecucion.IsEnabled AndAlso Status <> ExecutionStatus.Executing Then
			TimerEjecucion.Stop()
		End If
	End Sub

	Private Sub OnEditorIsSelectedChanged(ByVal sender As Object, ByVal e As EventArgs)
		If _TabBase.IsSelected Then
			RaisePropertyChanged("HeaderIcon")
		End If
	End Sub

	Private Sub ActualizarTiempoEjecucion(ByVal sender As Object, ByVal e As EventArgs)
		RaisePropertyChanged("Duracion")
	End Sub

	Public Sub Execute()
		Execute(Function() ExecuteAsync())
	End Sub

	Public Sub ShowStatistics()
		Execute(Function() ShowStatisticsAsync())
	End Sub

	''' <summary>
	''' With no running action, a new run starts. While one is executing, the same key press cancels
	''' it. In any other state, the leftover RunningAction is cleared so the next press can start a
	''' run. The returned task is not awaited.
	''' </summary>
	Private Sub Execute(ByVal taskGetter As Func(Of Task))
		If RunningAction Is Nothing Then
			taskGetter.Invoke()
		ElseIf Status = ExecutionStatus.Executing Then
			RunningAction.Cancel()
		Else
			RunningAction = Nothing
		End If

		OnStatusChanged()
	End Sub

	Friend Function PuedeEjecutar() As Boolean
		' Returns False when Project is Nothing.
		Return Project?.CurrentConnection IsNot Nothing
	End Function

	''' <summary>
	''' Set when a run starts, and cleared by that run's Finally when it is still the latest, or by
	''' Execute.
	''' </summary>
	Public Property RunningAction As EngineAction

	Public ReadOnly Property LastAction As EngineAction
		Get
			' Stays set after a run ends, and it is Nothing only before the first run.
			Return ExecutedActions.LastOrDefault()
		End Get
	End Property

	Public Property LastEnvironmentName As String

	Private CurrentError As Exception

	Private Sub AddStatisticsResultTabs(ByVal data As ExecutionData)
		' Adds one tab per non-null result table, labelled with that table's RenreVo and given no
		' precomputed statistics.
		If HasResult Then
			For Each dt In data.ResultsDataTables
				If dt IsNot Nothing Then AddStatisticsTab(dt.RenreVo(), dt, Nothing, data.EngineContext)
			Next
		End If
	End Sub

	Private Sub AddStatisticsTab(ByVal renreVo As String, ByVal originalData As DataTable, ByVal statistics As DataTable, ByVal engine As EngineContext)
		Dim stats = New Wpf.Controls.DataTableStatisticsControl With {
			.RenreVo = renreVo,
			.EngineContext = engine,
			.Statistics = statistics,
			.SourceDataTable = originalData
		}
		' The new tab opens with Result selected when there are results, otherwise with SQL.
		Dim initialSelection = If(HasResult, Wpf.Controls.TabsResultItem.Result, Wpf.Controls.TabsResultItem.SQL)
		' The callers pass exactly one of originalData and statistics, and FirstNotNull picks
		' whichever is set.
		FileEditorSQL.TabsResultado.AddCustomTab(ValmeZo.Language.Literals.Statistics, {originalData, statistics}.FirstNotNull, stats, initialSelection, Recursos.BitmapImage("/Resources/img/16x16/document_pulse.png"))
	End Sub


End Class
End Namespace
