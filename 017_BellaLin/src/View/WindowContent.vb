' Hosts the analysis window, with the catalog pane, the dashboard home and the currently opened
' report. Setting Dashboard builds one ReportViewModel per report and opens a default one, waiting
' for MainWindow to load if necessary. Changing SelectedReportViewModel first saves the outgoing
' report's layout through coercion, then shows the new report's disposition in
' PART_ReportPresenter. That disposition is created once per view model from the template's
' ReportTemplate and reused afterwards. The control also receives catalog items and expressions
' dragged into it and forwards them to the selected panel of the open report.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.Reports

Namespace BellaLin.View
    Public Class WindowContent
        Inherits Control
        Implements IExpressionReceiver, IControlWithCatalogView

        Shared Sub New()
            ' The control template is read from WindowContentTemplate.xaml in the assembly that
            ' contains Application, keyed by the WindowContent type. It is applied once to every
            ' instance as the default Template.
            Dim rd = New ResourceDictionary() With {
                .Source = New Uri($"pack://application:,,,/{Sydadex.Sql.ExtensionesDeAssembly.AssemblyName(GetType(Application).Assembly)};component/View/Themes/WindowContentTemplate.xaml", UriKind.Absolute)
            }
            TemplateProperty.OverrideMetadata(GetType(WindowContent), New FrameworkPropertyMetadata(rd(GetType(WindowContent))))
        End Sub

        Public Sub New()
            ' Under test there is no rendering pass, so the template is applied at once; this
            ' makes the PART_ elements available immediately.
            If CurrentDomain.IsTesting Then ApplyTemplate()
        End Sub

        Public Shared ReadOnly CatalogProperty As DependencyProperty = DependencyProperty.Register(NameOf(Catalog), GetType(ICommonCatalog), GetType(WindowContent))
        Public Shared ReadOnly IsCatalogExpandedProperty As DependencyProperty = DependencyProperty.Register(NameOf(IsCatalogExpanded), GetType(Boolean), GetType(WindowContent), New FrameworkPropertyMetadata(True))
        Public Shared ReadOnly IsNavigationViewVisibleProperty As DependencyProperty = DependencyProperty.Register(NameOf(IsNavigationViewVisible), GetType(Boolean), GetType(WindowContent), New FrameworkPropertyMetadata(True))
        ''' <summary>
        ''' Changing the dashboard rebuilds the report view models and opens a default report.
        ''' </summary>
        Public Shared ReadOnly DashboardProperty As DependencyProperty = DependencyProperty.Register(NameOf(Dashboard), GetType(Dashboard), GetType(WindowContent), New FrameworkPropertyMetadata(AddressOf OnDashboardChanged))
        ''' <summary>
        ''' The coerce callback runs before the value is committed, which is why the outgoing
        ''' report's layout can still be saved there.
        ''' </summary>
        Public Shared ReadOnly SelectedReportViewModelProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedReportViewModel), GetType(ReportViewModel), GetType(WindowContent), New FrameworkPropertyMetadata(AddressOf OnSelectedReportViewChanged, AddressOf OnSelectedReportViewModelCoerceValue))
        ''' <summary>
        ''' ReportDisposition is read-only for outside callers; only LoadReportDisposition writes
        ''' it, through this key.
        ''' </summary>
        Private Shared ReadOnly ReportDispositionPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(ReportDisposition), GetType(ReportDisposition), GetType(WindowContent), New FrameworkPropertyMetadata())
        Public Shared ReadOnly ReportDispositionProperty As DependencyProperty = ReportDispositionPropertyKey.DependencyProperty

        Private _ReportTemplate As DataTemplate
        Private _ReportPresenter As ContentPresenter
        Private _CatalogViewer As ControlCatalogo

        Public Property Catalog As ICommonCatalog
            Get
                Return GetValue(CatalogProperty)
            End Get
            Set
                SetValue(CatalogProperty, Value)
            End Set
        End Property

        Public Property IsCatalogExpanded As Boolean
            Get
                Return GetValue(IsCatalogExpandedProperty)
            End Get
            Set
                SetValue(IsCatalogExpandedProperty, Value)
            End Set
        End Property

        Public Property IsNavigationViewVisible As Boolean
            Get
                Return GetValue(IsNavigationViewVisibleProperty)
            End Get
            Set
                SetValue(IsNavigationViewVisibleProperty, Value)
            End Set
        End Property

        Public Property Dashboard As Dashboard
            Get
                Return GetValue(DashboardProperty)
            End Get
            Set
                SetValue(DashboardProperty, Value)
            End Set
        End Property

        Private Shared Sub OnDashboardChanged(wc As WindowContent, e As DependencyPropertyChangedEventArgs)
            wc.GoToDashboardHomeCommand.RaiseCanExecuteChanged()
            ' The old view models are dropped first, so none of them outlives the dashboard they
            ' belonged to.
            wc.ReportsViewModels = Nothing
            If e.NewValue IsNot Nothing Then
                wc.ReportsViewModels = New List(Of ReportViewModel)(wc.Dashboard.ActualReports.Select(Function(report) New ReportViewModel(report, wc)))
                Dim mw As MainWindow = wc.LogicalTreeAncestor(Of MainWindow)
                ' Opening a report needs a loaded window, so the call is deferred to the Loaded
                ' event unless the window is already loaded or the code is running under test.
                If mw.IsLoaded OrElse CurrentDomain.IsTesting Then
                    wc.OpenDefaultReport()
                Else
                    AddHandler mw.Loaded, AddressOf wc.OnMainWindowLoaded
                End If
            Else
                wc.SelectedReportViewModel = Nothing
            End If
        End Sub

        Public Property SelectedReportViewModel As ReportViewModel
            Get
                Return GetValue(SelectedReportViewModelProperty)
            End Get
            Set
                SetValue(SelectedReportViewModelProperty, Value)
            End Set
        End Property

        Private Shared Function OnSelectedReportViewModelCoerceValue(wc As WindowContent, value As Object) As Object
            ' Only a real switch to another report saves the layout, so re-assigning the same view
            ' model does not trigger a save.
            If wc.SelectedReportViewModel IsNot value Then wc.SaveLayout()
            Return value
        End Function

        Private Shared Sub OnSelectedReportViewChanged(wc As WindowContent, e As DependencyPropertyChangedEventArgs)
            wc.LoadReportDisposition(e.NewValue)
            ' Under test, bindings are not evaluated by layout, so they are forced in order for
            ' the new disposition to reflect the report at once.
            If CurrentDomain.IsTesting Then wc.ReportDisposition?.ForceEvaluateBindings()
            ' The re-execute command depends on whether a report is selected.
            wc.ReexecuteQueriesCommand.RaiseCanExecuteChanged()
        End Sub

        Public ReadOnly Property ReportDisposition As ReportDisposition
            Get
                Return GetValue(ReportDispositionProperty)
            End Get
        End Property

        Public Property ReportsViewModels As List(Of ReportViewModel)

        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()
            ' All three template parts are looked up by name; the two FindName results must exist
            ' for the handler registration and later loading to work.
            _ReportTemplate = Template.Resources("ReportTemplate")
            _ReportPresenter = Template.FindName("PART_ReportPresenter", Me)
            _CatalogViewer = Template.FindName("PART_CatalogViewer", Me)
            AddHandler _CatalogViewer.ObjetoFiltradoDoubleClick, AddressOf OnCatalogFilteredObjectDoubleClick
            If CurrentDomain.IsTesting Then _CatalogViewer.ForceEvaluateBindings()
            ' A report may have been selected before the template existed, and in that case
            ' LoadReportDisposition did nothing. Loading it here catches up.
            LoadReportDisposition(SelectedReportViewModel)
        End Sub

        Private Sub OpenDefaultReport()
            ' With no reports, a new one is created; with exactly one, it is opened. With several,
            ' the first visible report is opened, and if none is visible, the first report is
            ' opened. For example, if the first of three reports is hidden and the second is
            ' visible, the second one opens.
            If Dashboard.ActualReports.Count() = 0 Then
                NewReport()
            ElseIf Dashboard.ActualReports.Count() = 1 Then
                OpenReport(Dashboard.ActualReports.FirstOrDefault())
            Else
                Dim defaultReport = (From rep In Dashboard.ActualReports Where rep.IsVisible).FirstOrDefault()
                If defaultReport Is Nothing Then
                    defaultReport = Dashboard.ActualReports.First()
                End If
                OpenReport(defaultReport)
            End If
        End Sub

        Private Sub OnMainWindowLoaded(sender As Object, e As RoutedEventArgs)
            ' The handler detaches itself, so the default report is opened only once even if the
            ' window loads again.
            RemoveHandler DirectCast(sender, MainWindow).Loaded, AddressOf OnMainWindowLoaded
            OpenDefaultReport()
            RaiseDashboardPropertyChangedHierarchically()
        End Sub

        Private Sub LoadReportDisposition(reportViewModel As ReportViewModel)
            ' This does nothing until the template has supplied the presenter.
            If _ReportPresenter IsNot Nothing Then
                If reportViewModel Is Nothing Then
                    _ReportPresenter.Content = Nothing
                ElseIf reportViewModel.ReportDisposition IsNot Nothing Then
                    ' The cached disposition is reused, so a report keeps its control state and
                    ' layout when the user switches away and back.
                    _ReportPresenter.Content = reportViewModel.ReportDisposition
                Else
                    LogTime.Log($"LoadReportDisposition ({GetType(ReportDisposition).Name})", Sub()
                                                                                                 ' This is the first display of this report: the
                                                                                                 ' disposition is built from the template, bound to
                                                                                                 ' the view model and cached on it. The build time is
                                                                                                 ' logged.
                                                                                                 Dim rd As ReportDisposition = _ReportTemplate.LoadContent()
                                                                                                 rd.DataContext = reportViewModel
                                                                                                 reportViewModel.ReportDisposition = rd
                                                                                                 _ReportPresenter.Content = rd
                                                                                             End Sub)
                End If
                ' This mirrors whatever the presenter now shows, including Nothing, into the
                ' read-only ReportDisposition property.
                SetValue(ReportDispositionPropertyKey, _ReportPresenter.Content)
            End If
        End Sub

        Private Sub OnCatalogFilteredObjectDoubleClick(sender As Object, objetoFiltrado As ObjetoFiltrado)
            If SelectedReportViewModel IsNot Nothing Then
                ' A filtered object double-clicked in the catalog becomes a predicate of the open
                ' report, placed on the selected sheet when there is one.
                SelectedReportViewModel.Predicates.DropItem(objetoFiltrado, Nothing, SelectedReportViewModel.SelectedSheetView?.Sheet)
            End If
        End Sub

        Public ReadOnly Property ReexecuteQueriesCommand As New Comando(AddressOf ExecuteAll, Function() SelectedReportViewModel IsNot Nothing)

        Private Sub ExecuteAll()
            ' Records the update in the session information, reloads the catalog if the dashboard
            ' needs it, asks for parameter values, then runs all of the report's queries.
            SessionInformation.Add(ValmeZo.Language.Literals.UpdateReport)
            Dashboard.ReloadCatalogIfNeeded()
            Dim parameters As List(Of ValmeZo.Parameter) = SelectedReportViewModel.Report.ParametersUsed.ToList
            ' The parameter dialog is considered only when the report uses at least one parameter;
            ' a count of zero converts to False.
            If parameters.Count Then PanelConfigurarParametros.ShowIfNeeded(Dashboard, parameters, Catalog)
            SelectedReportViewModel.ExecuteAll()
        End Sub

        ''' <summary>
        ''' Going home needs a dashboard, which is why the command is refreshed whenever Dashboard
        ''' changes.
        ''' </summary>
        Public ReadOnly Property GoToDashboardHomeCommand As New Comando(AddressOf GoToDashboardHome, Function() Dashboard IsNot Nothing)
        Public ReadOnly Property NewReportCommand As New Comando(ValmeZo.Language.Literals.NewReport, AddressOf NewReport, Nothing)
        Public ReadOnly Property OpenReportCommand As New Comando(Sub(selectedReport As Report) OpenReport(selectedReport), Function(selectedReport) selectedReport IsNot Nothing)

        Private Sub NewReport()
            OpenReport(Dashboard.NewReport())
        End Sub

        Public Sub OpenReport(report As Report)
            SelectedReportViewModel = ReportViewModelFromReport(report)
        End Sub

        Public Sub OpenSheet(sheet As Sheet)
            ' The sheet is marked as selected before its report opens, so that the report shows
            ' that sheet when it is displayed.
            sheet.SetSelected()
            OpenReport(sheet.Report)
        End Sub

        Friend Function ReportViewModelFromReport(report As Report)
            If report Is Nothing Then Return Nothing
            ' View models are matched by reference to the report, so each report gets at most one
            ' view model. A new view model is added to the list so later lookups reuse it.
            Dim result = ReportsViewModels.FirstOrDefault(Function(vm) vm.Report Is report)
            If result Is Nothing Then
                result = New ReportViewModel(report, Me)
                ReportsViewModels.Add(result)
            End If
            Return result
        End Function

        Public Sub RaiseDashboardPropertyChangedHierarchically()

            SelectedReportViewModel?.RaisePropertyChangedHierarchically()
        End Sub

        Public Sub SaveLayout()
            ' Does nothing when no report is being displayed.
            ReportDisposition?.SaveLayouts()
        End Sub

        Private Sub GoToDashboardHome()
            SaveLayout()
            ' Clearing the selection empties the report presenter, which shows the dashboard home.
            SelectedReportViewModel = Nothing
        End Sub

        Public Sub RecibirObjeto(o As ICommonBusinessItem) Implements IExpressionReceiver.RecibirObjeto
            ' Received objects are only added when a panel view is selected and the report can be
            ' edited; otherwise the drop is ignored.
            If SelectedReportViewModel?.SelectedPanelView IsNot Nothing AndAlso Not SelectedReportViewModel.IsReadOnly Then SelectedReportViewModel?.SelectedPanelViewModel.AddIntoQuery(o)
        End Sub

        Public Sub RecibirExpresion(exp As Sydadex.Sql.IExpression) Implements IExpressionReceiver.RecibirExpresion
            If SelectedReportViewModel?.SelectedPanelView IsNot Nothing AndAlso Not SelectedReportViewModel.IsReadOnly Then SelectedReportViewModel?.SelectedPanelViewModel.AddExpressionIntoQuery(exp)
        End Sub

        Public Sub ReceiveFunction(bi As ICommonBusinessItem, op As CustomSqlFunctions) Implements IExpressionReceiver.ReceiveFunction
            If SelectedReportViewModel?.SelectedPanelView IsNot Nothing AndAlso Not SelectedReportViewModel.IsReadOnly Then SelectedReportViewModel?.SelectedPanelViewModel.AddFunctionIntoQuery(bi, op)
        End Sub

        Public Function TreeViewCatalog() As TreeView Implements ICatalogView.TreeViewCatalog
            ' Returns null until the template has been applied.
            Return _CatalogViewer?.TreeViewCatalog
        End Function

        Public Sub OnLocalizeBussinesItem() Implements IControlWithCatalogView.OnLocalizeBussinesItem
            ' Locating a business item requires the catalog to be visible, so the catalog is
            ' expanded.
            IsCatalogExpanded = True
        End Sub

    End Class
End Namespace
