' Shows, as a modal dialog, the history of a procedure's recent loads, with a data view split into
' a loads list and a daily summary. Two execution view models run the same loads query, and the
' selected sub-view picks which one the RenreVo, SQL and ExecuteQueryCommand members act on.
' Changing the view or the sub-view runs that model's query on demand, once per model until it
' holds a table or an exception. Every run goes through the Clon set as DataContext, which the
' constructor must assign before the Loaded handler starts the first query.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.ViewModels
Imports DevExpress.Xpf.Charts
Imports DevExpress.Xpf.Grid
Imports System.Windows
Imports System.Windows.Media

Namespace Sydadex.Etl.View
Partial Public Class PanelLoadsHistory

  Inherits PanelBase

#Region "Internals"

  ''' <summary>
  ''' Loads view model: after a run it holds a reversed copy of the whole result in DataTable and a
  ''' short slice of at most 30 rows in RecentLogs.
  ''' </summary>
  Public Class LastsLoadsViewModel
    Inherits RenreVoExecutionViewModel

    Private _RecentLogs As DataTable
    Public Property RecentLogs As DataTable
      Get
        Return _RecentLogs
      End Get
      Set(value As DataTable)
        _RecentLogs = value
        RaisePropertyChanged("RecentLogs")
      End Set
    End Property

    Public Sub New(procedureName As String, engineCreator As Func(Of EngineContext))
      MyBase.New(procedureName.LastLogsSql, ValmeZo.Language.Literals.LastsLoads, engineCreator)
    End Sub

    ''' <summary>
    ''' Clearing RecentLogs at the start means a rerun that returns no rows leaves it Nothing
    ''' instead of showing the previous run's slice.
    ''' </summary>
    Protected Overrides Sub OnExecutionStart()
      MyBase.OnExecutionStart()
      RecentLogs = Nothing
    End Sub

    Protected Overrides Sub OnExecutionComplete()
      MyBase.OnExecutionComplete()
      ' Null or empty results skip the reordering, so RecentLogs stays Nothing. Example: with 50
      ' rows, RecentLogs gets rows 1 to 30 in the order 30 down to 1, and DataTable is replaced by
      ' all 50 rows in the order 50 down to 1.
      If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 Then
        _RecentLogs = DataTable.DataRows.Take(30).Reverse.CopyToDataTable
        _DataTable = _DataTable.DataRows.Reverse.CopyToDataTable
      End If
    End Sub

  End Class

#End Region

  Public Property SelectedView As PanelLoadsHistoryViews
    Get
      Return _SelectedView
    End Get
    Set(value As PanelLoadsHistoryViews)
      _SelectedView = value
      ' Each view change can trigger the first query for the model that is now current.
      ExecuteIfNeeded()
    End Set
  End Property
  Private _SelectedView As PanelLoadsHistoryViews
  Public Property SelectedSubView As PanelLoadsHistorySubViews
    Get
      Return _SelectedSubView
    End Get
    Set(value As PanelLoadsHistorySubViews)
      _SelectedSubView = value
      ExecuteIfNeeded()
    End Set
  End Property
  Private _SelectedSubView As PanelLoadsHistorySubViews

  Public ReadOnly Property CurrentExecutionViewModel As RenreVoExecutionViewModel

    Get
      ' Any sub-view other than DailySummary maps to the loads model.
      Return If(SelectedSubView = PanelLoadsHistorySubViews.DailySummary, SummaryViewModel, LoadsViewModel)
    End Get
  End Property

  Public ReadOnly Property RenreVo As String
    Get
      Return CurrentExecutionViewModel.RenreVo
    End Get
  End Property
  Public ReadOnly Property SQL As String
    Get
      Return CurrentExecutionViewModel.SQL
    End Get
  End Property

  Public ReadOnly Property AllowReexecuteQuery As Boolean
    Get
      Return SelectedView.IsIn(PanelLoadsHistoryViews.Data)
    End Get
  End Property

  Public Property SelectedItem As DataRowView
  Public ReadOnly Property ShowChartError As Boolean
    Get
      ' True only when the loads model is idle and its last run left no exception.
      Return LoadsViewModel.IsExecuting = False AndAlso LoadsViewModel.Exception Is Nothing
    End Get
  End Property

  Public ReadOnly Property ChartReport As EtlReport
  Public ReadOnly Property SeriesPointCustomization As EtlChartSeriesPointCustomization
  Public ReadOnly Property LoadsViewModel As LastsLoadsViewModel
  Public ReadOnly Property SummaryViewModel As RenreVoExecutionViewModel
  Public ReadOnly Property Project As Proyecto
  Public ReadOnly Property ExecutionOptions As ProjectExecutionOptions
  Private _StartView As PanelLoadsHistoryViews

  Private Sub PanelBase_Loaded(sender As Object, e As RoutedEventArgs)
    ' Setting the view here, once the DataContext Clon exists, is what starts the first query.
    SelectedView = _StartView
    Me.NotifySomePropertiesMightHaveChanged()
  End Sub
  Public ReadOnly Property ShowExceptionCommand As Comando
  Public Property ExecuteQueryCommand As Comando

  ''' <summary>
  ''' Queries only in the Data view, and only while the current model has neither a table nor an
  ''' exception. Each model therefore queries once, on its first visit, and a failed run is not
  ''' repeated by switching views; only ExecuteQueryCommand runs it again.
  ''' </summary>
  Private Sub ExecuteIfNeeded()
    If SelectedView = PanelLoadsHistoryViews.Data AndAlso CurrentExecutionViewModel.DataTable Is Nothing AndAlso CurrentExecutionViewModel.Exception Is Nothing Then
      ExecuteQuery()
    End If
  End Sub

  Private Async Sub ExecuteQuery()
    ' A new handler is created on every call, and CheckAndNotifyCanExecute decides whether the run
    ' happens before anything touches the Clon.
    Dim engine = ExecutionOptions.CreateExecutionHandler()
    If engine.CheckAndNotifyCanExecute Then
      Try
        ' Necesario ejecutarlo en un Clon porque la tarea realiza cambios en el Proyecto.
        ' El hilo que llama, sobre el que se compararán los cambios es el del PanelDetailed
        Await DirectCast(DataContext, Clon).RunTask(CurrentExecutionViewModel.ExecuteQuery())
      Catch ex As Exception
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Applies DarFormato to each generated column and makes StartDate the first sort key, newest
  ''' first.
  ''' </summary>
  Private Sub GridControl_AutoGeneratingColumn(sender As Object, e As DevExpress.Xpf.Grid.AutoGeneratingColumnEventArgs)
    DarFormato(e.Column, CType(sender, GridControl))
    If e.Column.FieldName = "StartDate" Then
      e.Column.SortOrder = DevExpress.Data.ColumnSortOrder.Descending
      e.Column.SortIndex = 0
    End If
  End Sub

  ''' <summary>
  ''' Rows with a non-empty MessageError are drawn red; returning Nothing leaves the chart's default
  ''' color.
  ''' </summary>
  Private Function LoadChartColorChooser(item As Object) As Color?
    Dim msg = DirectCast(item, DataRowView).Row.Field(Of String)("MessageError")
    Return If(msg.IsNullOrEmpty, CType(Nothing, Color?), Colors.Red)
  End Function

  ''' <summary>
  ''' Adds the row's error message on its own line below the standard crosshair text.
  ''' </summary>
  Private Function LoadChartToolTipModifier(item As Object, originalText As String) As String
    Dim msg = DirectCast(item, DataRowView).Row.Field(Of String)("MessageError")
    Return If(msg.IsNullOrEmpty, originalText, originalText & vbNewLine & msg)
  End Function

  ''' <summary>
  ''' Private; open the panel through Show. Both view models run the procedure's loads query (LastLogsSql) through the
  ''' project's execution handler: the loads view keeps its rows (grid and chart), the daily summary view groups its own copy.
  ''' </summary>
  Private Sub New(procedureName As String, executionOptions As ProjectExecutionOptions)
    MyBase.New(ValmeZo.Language.Literals.LastsLoads)
    InitializeComponent()
    _Project = executionOptions.Project
    _ExecutionOptions = executionOptions
    _StartView = PanelLoadsHistoryViews.Data
    ' Both models share this factory, so each execution gets its engine context from a newly
    ' created execution handler.
    Dim engineCreator As Func(Of EngineContext) = Function() executionOptions.CreateExecutionHandler().CreateEngineContext()
    _LoadsViewModel = New LastsLoadsViewModel(procedureName, engineCreator)
    _SummaryViewModel = New RenreVoExecutionViewModel(procedureName.LastLogsSql, ValmeZo.Language.Literals.DailySummary, engineCreator)
    _SeriesPointCustomization = New EtlChartSeriesPointCustomization With {.ColorChooser = AddressOf LoadChartColorChooser,
                                                                            .CrosshairToolTipModifier = AddressOf LoadChartToolTipModifier}
    _ShowExceptionCommand = New Comando(Sub(ex As Exception) PanelTexto.Show(ex.FullStackTrace, True))
    ExecuteQueryCommand = New Comando(Sub() ExecuteQuery())

    MostrarBtnAceptar = False
    MostrarBtnCancelar = False
    StartSize = New Size(900, 560)
    ' ExecuteQuery casts DataContext to Clon, so this has to be set before Loaded selects the Data
    ' view.
    DataContext = New Clon(Me)
  End Sub

  ''' <summary>
  ''' Blocks until the dialog closes; because the constructor is private, this is the only way to
  ''' open the panel.
  ''' </summary>
  Public Shared Sub Show(procedureName As String, executionOptions As ProjectExecutionOptions)
    Call New PanelLoadsHistory(procedureName, executionOptions).ShowDialog()
  End Sub

End Class
End Namespace
