' Shows the engine's table sizes in three sub-views (a grid, a chart and a tree map), each backed
' by its own execution view model. All three share one factory that builds a new execution handler
' and engine context on each call. Setting SelectedView or SelectedSubView calls ExecuteIfNeeded,
' which runs the current sub-view's query only in the Data view and only while that sub-view has
' no result and no exception. The first query therefore runs on Loaded, when the start view chosen
' in the constructor is assigned through the property.
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Threading
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.ViewModels
Imports DevExpress.Xpf.Grid
Imports List = System.Windows.Documents.List

Namespace Sydadex.Etl.View
Partial Public Class PanelTableSizes
    Inherits Paneles.PanelBase

    Private _SelectedView As PanelTableSizesViews
    Private _SelectedSubView As PanelTableSizesSubViews
    ''' <summary>
    ''' Set in the constructor but only applied on Loaded, so the first query waits until the panel
    ''' is shown.
    ''' </summary>
    Private _StartView As PanelTableSizesViews

    ''' <summary>
    ''' The setter raises no change notification of its own; it only triggers ExecuteIfNeeded.
    ''' </summary>
    Public Property SelectedView As PanelTableSizesViews
        Set(ByVal value As PanelTableSizesViews)
            Me._SelectedView = value
            Me.ExecuteIfNeeded()
        End Set
        Get
            Return Me._SelectedView
        End Get
    End Property

    Public Property SelectedSubView As PanelTableSizesSubViews
        Set(ByVal value As PanelTableSizesSubViews)
            Me._SelectedSubView = value
            Me.ExecuteIfNeeded()
        End Set
        Get
            Return Me._SelectedSubView
        End Get
    End Property

    ''' <summary>
    ''' Any sub-view other than these three gives Nothing. RenreVo, SQL, ShowChartError and
    ''' ExecuteIfNeeded use the result without checking it, so they need one of these three values.
    ''' </summary>
    Public ReadOnly Property CurrentExecutionViewModel As RenreVoExecutionViewModel
        Get
            Select Case Me.SelectedSubView
                Case PanelTableSizesSubViews.Table : Return Me.TableViewModel
                Case PanelTableSizesSubViews.Chart : Return Me.ChartViewModel
                Case PanelTableSizesSubViews.TreeMap : Return Me.TreeMapViewModel
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public ReadOnly Property RenreVo As String
        Get
            Return Me.CurrentExecutionViewModel.RenreVo
        End Get
    End Property

    Public ReadOnly Property SQL As String
        Get
            Return Me.CurrentExecutionViewModel.SQL
        End Get
    End Property

    Public ReadOnly Property AllowReexecuteQuery As Boolean
        Get
            Return SelectedView.IsIn(PanelTableSizesViews.Data)
        End Get
    End Property

    Public ReadOnly Property ShowChartError As Boolean
        Get
            ' True once the current sub-view's query is idle and has recorded no exception.
            Return Not Me.CurrentExecutionViewModel.IsExecuting AndAlso Me.CurrentExecutionViewModel.Exception Is Nothing
        End Get
    End Property

    Public ReadOnly Property ChartReport As EtlReport

    Public ReadOnly Property TableViewModel As RenreVoExecutionViewModel
    Public ReadOnly Property ChartViewModel As RenreVoExecutionViewModel
    Public ReadOnly Property TreeMapViewModel As TreeMapExecutionViewModel

    Public ReadOnly Property Project As Proyecto
    Public ReadOnly Property ExecutionOptions As ProjectExecutionOptions

    ''' <summary>
    ''' Assigning through the property, not the field, is what starts the first query. The
    ''' notification then refreshes every binding on the Clon.
    ''' </summary>
    Private Sub PanelBase_Loaded(sender As Object, e As RoutedEventArgs)
        Me.SelectedView = Me._StartView
        Me.NotifySomePropertiesMightHaveChanged
    End Sub

    Public ReadOnly Property ShowExceptionCommand As New Comando(Sub(ex As Exception) Paneles.PanelTexto.Show(ex.FullStackTrace, True))
    Property ExecuteQueryCommand As New Comando(AddressOf ExecuteQuery)

    ''' <summary>
    ''' Each sub-view's query runs at most once on its own. A result or an exception already held
    ''' stops the run, so a failed sub-view only runs again through ExecuteQueryCommand.
    ''' </summary>
    Private Sub ExecuteIfNeeded()
        If Me.SelectedView = PanelTableSizesViews.Data AndAlso Me.CurrentExecutionViewModel.DataTable Is Nothing AndAlso Me.CurrentExecutionViewModel.Exception Is Nothing Then
            Me.ExecuteQuery()
        End If
    End Sub

    Private Sub GridControl_AutoGeneratingColumn(sender As Object, e As AutoGeneratingColumnEventArgs)
        Dim g = DirectCast(sender, GridControl)
        e.Column.DarFormato(g)
    End Sub

    ''' <summary>
    ''' Private; open the panel through Show. The three sub-views query the engine's TableSizes view through
    ''' the project's execution handler: the table and the chart its rows, the tree map the space per table.
    ''' </summary>
    Private Sub New(ByVal executionOptions As ProjectExecutionOptions)
        MyBase.New(ValmeZo.Language.Literals.TablesSizes)
        InitializeComponent()
        Me._Project = executionOptions.Project
        Me._ExecutionOptions = executionOptions
        Me._StartView = PanelTableSizesViews.Data
        ' Every call builds a new execution handler and engine context, so separate executions do
        ' not share an engine.
        Dim engineCreator As Func(Of EngineContext) = Function() executionOptions.CreateExecutionHandler().CreateEngineContext()
        ' Grid and chart get the same query text but separate view models, so each runs and keeps
        ' its own result.
        Dim renreVo = SydadexViewName.TableSizes.SelectAllSql(Nothing)
        Me._TableViewModel = New RenreVoExecutionViewModel(renreVo, ValmeZo.Language.Literals.TablesSizes, engineCreator)
        Me._ChartViewModel = New RenreVoExecutionViewModel(renreVo, ValmeZo.Language.Literals.TablesSizes, engineCreator)
        Me._TreeMapViewModel = New TreeMapExecutionViewModel(engineCreator)

        Me.MostrarBtnAceptar = False
        Me.MostrarBtnCancelar = False
        Me.StartSize = New Size(900, 560)
        ' ExecuteQuery casts DataContext back to Clon to run its task.
        Me.DataContext = New Clon(Me)
    End Sub

    Public Shared Sub Show(ByVal executionOptions As ProjectExecutionOptions)
        ' Opens the panel modally; the constructor is private, so this is the way in.
        Call New PanelTableSizes(executionOptions).ShowDialog()
    End Sub

    Public Class TreeMapExecutionViewModel
        Inherits RenreVoExecutionViewModel

        Sub New(ByVal engineCreator As Func(Of EngineContext))
            ' Doubled braces are literal, so this part reads ${object_id}.${TableName}; DiskSpaceKB is
            ' summed per table as DiskSpaceKB.
            MyBase.New(
                $"select {SydadexViews.TableSizes.object_id.ToString}, ${{{SydadexViews.TableSizes.object_id.ToString}}}.${{{SydadexViews.TableSizes.TableName.ToString}}} TableName, sum({SydadexViews.TableSizes.DiskSpaceKB.ToString}) DiskSpaceKB,
from Sydadex${NameOf(SydadexViews.TableSizes)}", ValmeZo.Language.Literals.TablesSizes, engineCreator)
        End Sub

        ''' <summary>
        ''' Through the List alias in the imports, this is an array of
        ''' System.Windows.Documents.List.
        ''' </summary>
        Public Property Groups As List()
    End Class

    ''' <summary>
    ''' A new execution handler first checks and reports whether execution may proceed. If it may,
    ''' the current sub-view's query runs through Clon.RunTask. Being Async Sub, the method returns
    ''' to the caller at the await, and exceptions from the await are caught here and not rethrown.
    ''' </summary>
    Private Async Sub ExecuteQuery()
        If Me.ExecutionOptions.CreateExecutionHandler().CheckAndNotifyCanExecute() Then
            Try
                Await DirectCast(Me.DataContext, Clon).RunTask(Me.CurrentExecutionViewModel.ExecuteQuery())
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
End Namespace
