' Builds the series of a DevExpress chart (`grafico`) from a DataTable and a
' QueryColumnCollection, and rebuilds it whenever a dependency property or a column event signals
' a change. ActualizarGrafico runs the whole pipeline. It clears the chart, validates the columns,
' snapshots the useful dimensions and indicators, and picks one of four builders by dimension
' count and panel type. CompletarUltimosDetalles then applies axis-order corrections and shared
' pie colors and titles. Every builder takes its rows from RowsOrdenadas. A rebuild requested
' before Loaded is deferred through UpdateOnLoaded. Draw-time handlers adjust legend, label and
' crosshair text using state cached during the build (DimensionesActuales, IndicadoresActuales,
' ColoresParaSeries, LegendPointsToShow).
Option Compare Text

Imports DorsaVel.Reports
Imports ValmeZo
Imports Sydadex.Sql

Imports System.Linq
Imports System.Data
Imports System.Windows

Imports DevExpress.Xpf.Charts

Namespace BellaLin.View
Partial Public Class ChartView
    Inherits System.Windows.Controls.ScrollViewer
    Implements IControlConSeleccion
    Implements IPanelContentView

    ''' <summary>
    ''' Attached flag registered with Range as owner type, defaulting to False;
    ''' RangeDataContext_Changed sets it to True for ranges whose parent is an AxisY2D.
    ''' </summary>
    Public Shared ReadOnly IsAxisY2DRangeProperty As DependencyProperty = _
        DependencyProperty.RegisterAttached(
            "IsAxisY2DRange", _
            GetType(Boolean), _
            GetType(DevExpress.Xpf.Charts.Range), _
            New FrameworkPropertyMetadata(False))

    ''' <summary>
    ''' Source rows for every builder; columns are looked up by the FieldName of the QueryColumns.
    ''' Setting it has no change callback, so it does not redraw by itself.
    ''' </summary>
    Public Shared ReadOnly DataTableProperty As DependencyProperty = _
        DependencyProperty.Register("DataTable", _
                                    GetType(DataTable), _
                                    GetType(ChartView))

    ''' <summary>
    ''' Replaced by PanelType_Changed when its runtime type does not match the panel type;
    ''' LimpiarGrafico and the builders read Diagram.Series without a null check, so it must be set
    ''' before any rebuild.
    ''' </summary>
    Public Shared ReadOnly DiagramProperty As DependencyProperty = _
        DependencyProperty.Register("Diagram", _
                                    GetType(DevExpress.Xpf.Charts.Diagram), _
                                    GetType(ChartView))

    ''' <summary>
    ''' Changing the panel type can recreate the diagram and always triggers a full rebuild when the
    ''' new type is a chart type.
    ''' </summary>
    Public Shared ReadOnly PanelTypeProperty As DependencyProperty = _
        DependencyProperty.Register("PanelType", _
                                    GetType(PanelType), _
                                    GetType(ChartView), _
                                    New FrameworkPropertyMetadata( _
                                        AddressOf PanelType_Changed))

    ''' <summary>
    ''' Raw user flag; the effective value is ArgumentosIntercambiados, which also depends on
    ''' whether the panel type allows swapping.
    ''' </summary>
    Public Shared ReadOnly ArgumentsSwappedProperty As DependencyProperty = _
        DependencyProperty.Register("ArgumentsSwapped", _
                                    GetType(Boolean), _
                                    GetType(ChartView), _
                                    New FrameworkPropertyMetadata( _
                                        AddressOf SwitchedArguments_Changed))

    ''' <summary>
    ''' Indexed by position in GuardarPaletaColoresParaGraficosTarta, so the i-th distinct pie
    ''' argument gets the i-th palette color.
    ''' </summary>
    Public Shared ReadOnly PaletteProperty As DependencyProperty = _
        DependencyProperty.Register("Palette", _
                                    GetType(PredefinedPalette), _
                                    GetType(ChartView))

    Public Shared ReadOnly ShowCrosshairLinesProperty As DependencyProperty = _
        DependencyProperty.Register("ShowCrosshairLines", _
                                    GetType(Boolean), _
                                    GetType(ChartView), _
                                    New FrameworkPropertyMetadata(True))

    Public Shared ReadOnly AlwaysShowZeroProperty As DependencyProperty = _
        DependencyProperty.Register("AlwaysShowZero", _
                                    GetType(Boolean), _
                                    GetType(ChartView))

    ''' <summary>
    ''' Both bounds share OnMinMaxValuePropertyChanged; Nothing on either one makes SetYAxisMinMax
    ''' reset the Y range to automatic first.
    ''' </summary>
    Public Shared ReadOnly MaxValueProperty As DependencyProperty = _
        DependencyProperty.Register("MaxValue", _
                                    GetType(Nullable(Of Double)), _
                                    GetType(ChartView), _
                                    New FrameworkPropertyMetadata( _
                                        Nothing, _
                                        AddressOf OnMinMaxValuePropertyChanged))

    Public Shared ReadOnly MinValueProperty As DependencyProperty = _
        DependencyProperty.Register("MinValue", _
                                    GetType(Nullable(Of Double)), _
                                    GetType(ChartView), _
                                    New FrameworkPropertyMetadata( _
                                        Nothing, _
                                        AddressOf OnMinMaxValuePropertyChanged))

    ''' <summary>
    ''' Read-only registration: only this class (or a derived one) can write it, through the
    ''' protected setter that uses this key.
    ''' </summary>
    Public Shared ReadOnly MostrarCheckBoxEnLegendaPropertyKey As DependencyPropertyKey = _
        DependencyProperty.RegisterReadOnly("MostrarCheckBoxEnLegenda",
                                            GetType(Boolean),
                                            GetType(ChartView),
                                            New FrameworkPropertyMetadata(False))

    Public Shared ReadOnly MostrarCheckBoxEnLegendaProperty As DependencyProperty = MostrarCheckBoxEnLegendaPropertyKey.DependencyProperty

    ''' <summary>
    ''' The change callback moves the four event subscriptions from the old collection to the new
    ''' one.
    ''' </summary>
    Public Shared ReadOnly ColumnsSourceProperty As DependencyProperty = _
        DependencyProperty.Register("ColumnsSource", _
                                    GetType(QueryColumnCollection), _
                                    GetType(ChartView), _
                                    New FrameworkPropertyMetadata( _
                                        AddressOf ColumnsSource_Changed))

    ''' <summary>
    ''' Overrides DataContext metadata for Range so that each Range, when its data context changes,
    ''' checks whether it sits inside an AxisY2D.
    ''' </summary>
    Shared Sub New()
        FrameworkContentElement.DataContextProperty.OverrideMetadata( _
            GetType(DevExpress.Xpf.Charts.Range), _
            New FrameworkPropertyMetadata( _
                AddressOf RangeDataContext_Changed))
    End Sub
    ''' <summary>
    ''' Establece la propiedad adjunta para indicar que el Range se coló en un AxisY2D
    ''' </summary>
    Private Shared Sub RangeDataContext_Changed(ByVal obj As DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        ' DirectCast holds because the metadata override is registered only for Range. The flag is
        ' only ever set to True here, never reset.
        Dim range = DirectCast(obj, DevExpress.Xpf.Charts.Range)
        If TypeOf range.Parent Is AxisY2D Then
            range.SetValue(IsAxisY2DRangeProperty, True)
        End If
    End Sub

    Public Property DataTable() As DataTable
        Get
            Return GetValue(DataTableProperty)
        End Get
        Set(ByVal value As DataTable)
            SetValue(DataTableProperty, value)
        End Set
    End Property
    Public Property Diagram() As DevExpress.Xpf.Charts.Diagram
        Get
            Return GetValue(DiagramProperty)
        End Get
        Set(ByVal value As DevExpress.Xpf.Charts.Diagram)
            SetValue(DiagramProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the diagram is not an XYDiagram2D; callers guard with EsDiagramaXY
    ''' before using it.
    ''' </summary>
    Friend Function XYDiagram2D() As XYDiagram2D
        Return TryCast(Diagram, XYDiagram2D)
    End Function

    Public Property PanelType() As PanelType
        Get
            Return GetValue(PanelTypeProperty)
        End Get
        Set(ByVal value As PanelType)
            SetValue(PanelTypeProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Runs only when the new panel type is a chart type and the value changed. The diagram is
    ''' recreated only if it is missing or its exact runtime type differs from the one the factory
    ''' requires; otherwise the existing diagram object is kept.
    ''' </summary>
    Private Shared Sub PanelType_Changed(ByVal obj As DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim cv = DirectCast(obj, ChartView)

        If ExtensionesDePanelType.EsGrafico(cv.PanelType) AndAlso e.NewValue IsNot e.OldValue Then
            If cv.Diagram Is Nothing OrElse Not cv.Diagram.GetType Is ChartFactory.DiagramTypeFromPanelType(cv.PanelType) Then
                cv.Diagram = ChartFactory.CreateDiagramByPanelType(cv.PanelType)
            End If
            cv.ActualizarGrafico()
        End If
    End Sub

    Public Property ArgumentsSwapped() As Boolean
        Get
            Return GetValue(ArgumentsSwappedProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ArgumentsSwappedProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Ignored while DataContext is Nothing. A later rebuild still reads ArgumentosIntercambiados,
    ''' so the flag takes effect then.
    ''' </summary>
    Private Shared Sub SwitchedArguments_Changed(ByVal obj As DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim cv = DirectCast(obj, ChartView)

        If cv.DataContext IsNot Nothing Then
            cv.InterCambiarArgumentos()
        End If
    End Sub

    Public Property Palette() As PredefinedPalette
        Get
            Return GetValue(PaletteProperty)
        End Get
        Set(ByVal value As PredefinedPalette)
            SetValue(PaletteProperty, value)
        End Set
    End Property
    Public Property ShowCrosshairLines() As Boolean
        Get
            Return GetValue(ShowCrosshairLinesProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShowCrosshairLinesProperty, value)
        End Set
    End Property
    Public Property AlwaysShowZero() As Boolean
        Get
            Return GetValue(AlwaysShowZeroProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(AlwaysShowZeroProperty, value)
        End Set
    End Property
    Public Property MaxValue() As Nullable(Of Double)
        Get
            Return GetValue(MaxValueProperty)
        End Get
        Set(ByVal value As Nullable(Of Double))
            SetValue(MaxValueProperty, value)
        End Set
    End Property
    Public Property MinValue() As Nullable(Of Double)
        Get
            Return GetValue(MinValueProperty)
        End Get
        Set(ByVal value As Nullable(Of Double))
            SetValue(MinValueProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Runs on a change of either bound and reapplies the Y range at once, without rebuilding the
    ''' series.
    ''' </summary>
    Private Shared Sub OnMinMaxValuePropertyChanged(ByVal cv As ChartView, _
                                                    ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        cv.SetYAxisMinMax()
    End Sub

    Public Property MostrarCheckBoxEnLegenda() As Boolean
        Get
            Return GetValue(MostrarCheckBoxEnLegendaProperty)
        End Get
        Protected Set(ByVal value As Boolean)
            SetValue(MostrarCheckBoxEnLegendaPropertyKey, value)
        End Set
    End Property
    ''' <summary>
    ''' Example: two indicators without swapping give two series, so the legend checkboxes are
    ''' shown; a single series hides them.
    ''' </summary>
    Private Sub ActualizarCheckBoxEnLegenda()
        MostrarCheckBoxEnLegenda = Diagram.Series.Count > 1
    End Sub

    Public Property ColumnsSource() As QueryColumnCollection
        Get
            Return GetValue(ColumnsSourceProperty)
        End Get
        Set(ByVal value As QueryColumnCollection)
            SetValue(ColumnsSourceProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Unsubscribes from the outgoing collection first, so it can no longer trigger rebuilds of
    ''' this view. All four events end in ActualizarGrafico; e.NewValue and cv.ColumnsSource are the
    ''' same object at this point.
    ''' </summary>
    Private Shared Sub ColumnsSource_Changed(ByVal obj As DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim cv = DirectCast(obj, ChartView)
        If e.OldValue IsNot Nothing Then
            RemoveHandler DirectCast(e.OldValue, QueryColumnCollection).ColumnaOrdenada, AddressOf cv.OnColumnaOrdenada
            RemoveHandler DirectCast(e.OldValue, QueryColumnCollection).ChartSerieTypeChanged, AddressOf cv.OnTipoSerieEnColumnaCambiado
            RemoveHandler DirectCast(e.OldValue, QueryColumnCollection).ColumnVisibilityChanged, AddressOf cv.OnColumnVisibilityChanged
            RemoveHandler DirectCast(e.OldValue, QueryColumnCollection).ViewModels.ColumnTypeChanged, AddressOf cv.OnColumnTypeChanged
        End If
        If e.NewValue IsNot Nothing Then
            AddHandler cv.ColumnsSource.ColumnaOrdenada, AddressOf cv.OnColumnaOrdenada
            AddHandler cv.ColumnsSource.ChartSerieTypeChanged, AddressOf cv.OnTipoSerieEnColumnaCambiado
            AddHandler cv.ColumnsSource.ColumnVisibilityChanged, AddressOf cv.OnColumnVisibilityChanged
            AddHandler cv.ColumnsSource.ViewModels.ColumnTypeChanged, AddressOf cv.OnColumnTypeChanged
        End If
    End Sub

    ''' <summary>
    ''' Performs a rebuild deferred by ActualizarGrafico when the view was not yet loaded and the
    ''' table has columns, then attaches the draw handlers. OnUnloaded detaches them, so repeated
    ''' load and unload cycles keep a single subscription.
    ''' </summary>
    Private Sub OnLoaded() Handles MyBase.Loaded
        If UpdateOnLoaded AndAlso DataTable.Columns.Count > 0 Then
            ActualizarGrafico()
        End If

        AddHandler grafico.CustomDrawSeriesPoint, AddressOf grafico_CustomDrawSeriesPoint
        AddHandler grafico.CustomDrawCrosshair, AddressOf grafico_CustomDrawCrosshair
    End Sub
    Private Sub OnUnloaded() Handles MyBase.Unloaded
        RemoveHandler grafico.CustomDrawSeriesPoint, AddressOf grafico_CustomDrawSeriesPoint
        RemoveHandler grafico.CustomDrawCrosshair, AddressOf grafico_CustomDrawCrosshair
    End Sub

    ''' <summary>
    ''' Sorting, series-type, visibility and column-type changes all lead to a full rebuild rather
    ''' than an incremental update.
    ''' </summary>
    Private Sub OnColumnaOrdenada(ByVal sender As Object, ByVal e As EventArgs)
        ActualizarGrafico()
    End Sub
    Private Sub OnColumnTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ActualizarGrafico()
    End Sub
    Private Sub OnTipoSerieEnColumnaCambiado(ByVal sender As Object, ByVal e As EventArgs)
        ActualizarGrafico()
    End Sub
    Private Sub OnColumnVisibilityChanged(ByVal sender As Object, ByVal e As EventArgs)
        ActualizarGrafico()
    End Sub

    ''' <summary>
    ''' Snapshot taken after validation. The builders, EsGraficoDosDimensiones and the draw handlers
    ''' read these lists, not ColumnsSource, so they stay consistent with the last build.
    ''' </summary>
    Private Sub ActualizarColumnasActuales()
        DimensionesActuales = ColumnsSource.DimensionesUtiles.Cast(Of QueryColumn).ToList
        IndicadoresActuales = ColumnsSource.IndicadoresUtiles.Cast(Of QueryColumn).ToList
    End Sub

    ''' <summary>
    ''' Returns rows only in multiple-selection mode. Non-DataRow items and deleted or detached rows
    ''' are dropped, because reading their fields would throw. ToList fixes the result so later
    ''' selection changes do not alter it. The setter discards its value.
    ''' </summary>
    Friend Property FilasSeleccionadas() As IEnumerable(Of DataRow)
        Get
            If grafico.SelectedItems IsNot Nothing And grafico.SelectionMode = ElementSelectionMode.Multiple Then
                Return (From item In grafico.SelectedItems.Cast(Of Object)()
                        Where TypeOf item Is DataRow
                        Select item, row = DirectCast(item, DataRow)
                        Where row.RowState <> DataRowState.Deleted AndAlso _
                            row.RowState <> DataRowState.Detached
                        Select row).ToList
            Else
                Return {}
            End If
        End Get
        Set(ByVal value As IEnumerable(Of DataRow))
            'no hay vuelta atrás
        End Set
    End Property

    Public Sub ClearSelection() Implements DorsaVel.Reports.IControlConSeleccion.ClearSelection
        If grafico.SelectedItems IsNot Nothing Then
            grafico.SelectedItems.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Queued at Render priority so the assignment runs after work already waiting on the
    ''' dispatcher, such as a rebuild, instead of during it.
    ''' </summary>
    Public Sub SetSeleccion(rowViews As System.Collections.Generic.IEnumerable(Of System.Data.DataRowView)) Implements DorsaVel.Reports.IControlConSeleccion.SetSeleccion
        'esto solo admite una
        Dispatcher.BeginInvoke(Sub()
                                   grafico.SelectedItems = rowViews
                               End Sub, System.Windows.Threading.DispatcherPriority.Render)
    End Sub


    ''' <summary>
    ''' False before the first successful build, while the snapshot is still Nothing.
    ''' </summary>
    Friend ReadOnly Property EsGraficoDosDimensiones() As Boolean
        Get
            Return DimensionesActuales IsNot Nothing AndAlso DimensionesActuales.Count = 2
        End Get
    End Property
    ''' <summary>
    ''' Swapping is not applied to existing series; the builders read ArgumentosIntercambiados and
    ''' produce a new layout.
    ''' </summary>
    Private Sub InterCambiarArgumentos()
        ActualizarGrafico()
    End Sub

    ''' <summary>
    ''' EstaVaciando makes grafico_CustomDrawSeriesPoint skip customization while series are being
    ''' removed. Secondary Y axes and X-axis reversal are reset because the builders and
    ''' AplicarCorreccionesDeOrden set them again on each build, so nothing from the previous chart
    ''' carries over.
    ''' </summary>
    Friend Sub LimpiarGrafico()
        EstaVaciando = True

        Diagram.Series.Clear()

        If EsDiagramaXY() Then
            XYDiagram2D.SecondaryAxesY.Clear()
            XYDiagram2D.ActualAxisX.Reverse = False
        End If

        EstaVaciando = False
    End Sub

    Public ReadOnly Property UpdateOnActivateView As Boolean = False Implements IPanelContentView.UpdateOnActivateView
    ''' <summary>
    ''' Maps each pie argument to a color, filled after a build and read at draw time; keys are the
    ''' boxed arguments compared with Equals.
    ''' </summary>
    Private Property ColoresParaSeries As New Dictionary(Of Object, System.Windows.Media.Color)
    Friend DimensionesActuales As List(Of QueryColumn)
    Friend IndicadoresActuales As List(Of QueryColumn)

    ''' <summary>
    ''' True only while LimpiarGrafico runs.
    ''' </summary>
    Private EstaVaciando As Boolean
    ''' <summary>
    ''' Set when a rebuild is requested before Loaded; OnLoaded then performs it.
    ''' </summary>
    Private UpdateOnLoaded As Boolean
    ''' <summary>
    ''' Lets ActualizarGrafico run without being loaded and rethrow build errors instead of showing
    ''' them.
    ''' </summary>
    Private UsedInTest As Boolean
    ''' <summary>
    ''' First point for each distinct argument across all pie series; every other point gets empty
    ''' legend text.
    ''' </summary>
    Private LegendPointsToShow As List(Of SeriesPoint)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Calls OnLoaded directly because no visual tree will raise Loaded; UsedInTest is set before
    ''' that so a pending rebuild is not needed.
    ''' </summary>
    Public Sub New(ByVal isUsedInTest As Boolean)
        Me.New()
        UsedInTest = isUsedInTest
        OnLoaded()
    End Sub

    ''' <summary>
    ''' Entry point of every rebuild. When not loaded (and not in a test), it only sets
    ''' UpdateOnLoaded. The order is: batch, set the Y range, clear, validate, snapshot columns,
    ''' build, then set the legend checkbox.
    ''' </summary>
    Friend Sub ActualizarGrafico()
        If Me.IsLoaded OrElse UsedInTest Then
            UpdateOnLoaded = False
            Try
                ' Batching is matched by the EndInit calls in Finally, which also run after the
                ' early Return and after an error, so the chart never stays inside BeginInit.
                grafico.BeginInit()
                Diagram.Series.BeginInit()
                ' Applied before clearing, so the bounds are in place before the new series
                ' arrive.
                SetYAxisMinMax()
                LimpiarGrafico()
                ' A non-empty message means the columns do not fit this panel type; the chart has
                ' already been cleared, so it is left empty.
                Dim msg = DataPanel.ComprobacionesGraficos(ColumnsSource, DataTable, PanelType)
                If Not String.IsNullOrEmpty(msg) Then
                    Return
                End If
                ActualizarColumnasActuales()

                'habilitamos el selection mode
                grafico.SelectionMode = ElementSelectionMode.Multiple

                ' Two or more dimensions take precedence over scatter and stock. For example, a
                ' scatter panel with two dimensions is built as a two-dimension chart.
                If DimensionesActuales.Count > 1 Then
                    ConstruirGraficoDeDosDimensiones()
                ElseIf PanelType.EsDeDispersion Then
                    ConstruirGraficoDispersion()
                ElseIf PanelType.SuperType = PanelSuperType.Stock Then
                    ConstruirGraficoStock()
                Else
                    ConstruirGraficoDeNIndicadores()
                End If

                ActualizarCheckBoxEnLegenda()
            Catch ex As Exception
                ' Outside tests, the error is logged unless running a development build. The
                ' message box is queued for after rendering, and the series are cleared so a
                ' half-built chart is not shown.
                If UsedInTest Then
                    Throw ex
                End If
                If Not EntryAssembly.IsDevelopment Then
                    ex.LogException
                End If
                Dispatcher.BeginInvoke(Sub()
                                           UserInteraction.Box(ValmeZo.Language.Literals.ThereWasAnErrorUpdatingTheChartDevelopersAlreadyNotified, ex)
                                       End Sub, System.Windows.Threading.DispatcherPriority.Render)
                'Ultımo recurso para salir del bloqueo: -> Borrar todas las series
                LimpiarGrafico()
            Finally
                Diagram.Series.EndInit()
                grafico.EndInit()
                CompletarUltimosDetalles()
            End Try
        Else
            UpdateOnLoaded = True
        End If
    End Sub

    Private Sub IPanelContentView_Actualizar() Implements IPanelContentView.Actualizar
        ActualizarGrafico()
    End Sub

    ''' <summary>
    ''' When either bound is missing, the range is first reset to automatic, and both values (one
    ''' possibly Nothing) are then passed on. Null-conditionals skip everything while the axis or
    ''' its range does not exist yet.
    ''' </summary>
    Private Sub SetYAxisMinMax()
        If EsDiagramaXY() Then
            If MinValue Is Nothing OrElse MaxValue Is Nothing Then
                XYDiagram2D.ActualAxisY?.ActualWholeRange?.SetAuto()
            End If
            XYDiagram2D.ActualAxisY?.ActualWholeRange?.SetMinMaxValues(MinValue, MaxValue)
        End If
    End Sub
    ''' <summary>
    ''' Needs at least one dimension and two indicators. With three indicators the third sets the
    ''' bubble weight. With two, the second indicator is the weight, and a Bubble panel
    ''' plots the dimension against the first indicator.
    ''' </summary>
    Private Sub ConstruirGraficoDispersion()
        ' ElementAt throws ArgumentOutOfRangeException when there is no dimension or fewer than
        ' two indicators; ActualizarGrafico catches and reports it.
        Dim colPrimeraDimension = DimensionesActuales.ElementAt(0)
        Dim colXActual = IndicadoresActuales.ElementAt(0)
        Dim colYActual = IndicadoresActuales.ElementAt(1)

        ' The panel type's series must be a BubbleSeries2D, otherwise DirectCast throws
        ' InvalidCastException.
        Dim bubbleSerie = DirectCast(ChartFactory.CreateSeriesInstanceByPanelType(Me.PanelType), BubbleSeries2D)

        Dim aliasX = colXActual.FieldName
        Dim aliasY = colYActual.FieldName
        Dim aliasDimension = colPrimeraDimension.FieldName

        Dim aliasSize As String = Nothing
        Dim columnaSize As QueryColumn

        ' Default axes: first indicator on X, second on Y. The Bubble branch below overrides them.
        XYDiagram2D.EstablecerFormatoYTituloEjeX(colXActual)
        XYDiagram2D.EstablecerFormatoYTituloEjeY(colYActual)

        Dim MaxSize As Double = 0
        Dim MinSize As Double = 0

        Dim hintPattern As String = String.Empty

        ' Bubble sizes scale with the average of the X indicator and its digit count. Example:
        ' average 1200 gives 4 digits, MaxSize 1200/4 = 300, MinSize 1200/16 = 75.
        If IndicadoresActuales.Count = 3 Then
            columnaSize = IndicadoresActuales.ElementAt(2)
            aliasSize = columnaSize.FieldName
            Dim Moda = DataTable.Avg(colXActual.FieldName)
            Dim ModaEntero = CInt(Moda).ToString.Count
            MaxSize = Moda / (ModaEntero / 1)
            MinSize = Moda / (4 * ModaEntero)
            hintPattern = $"{colXActual.Alias} : {{A:{colXActual.StringFormat}}} {vbCrLf}{colYActual.Alias} : {{V:{colYActual.StringFormat}}} {vbCrLf}{columnaSize.Alias} : {{W:{columnaSize.StringFormat}}}"
        Else
            ' With two indicators, the weight comes from the second indicator, the same column
            ' plotted on Y.
            aliasSize = colYActual.FieldName
            ' Bubble layout: argument is the dimension value, value is the first indicator, weight
            ' is the second, with fixed sizes 0.9 and 0.3. The legend and labels show the
            ' argument.
            If PanelType = PanelType.Bubble Then
                XYDiagram2D.EstablecerFormatoEjeX(colPrimeraDimension)
                XYDiagram2D.EstablecerTituloEjeX(Nothing)
                XYDiagram2D.EstablecerFormatoYTituloEjeY(colXActual)
                bubbleSerie.LegendTextPattern = "{A}"
                bubbleSerie.Label.TextPattern = "{A}"
                aliasX = colPrimeraDimension.FieldName
                aliasY = colXActual.FieldName
                MaxSize = 0.9
                MinSize = 0.6 / 2
                hintPattern = $"{{A}} {vbCrLf}{colXActual.Alias} : {{V:{colXActual.StringFormat}}} {vbCrLf}{colYActual.Alias} : {{W:{colYActual.StringFormat}}}"
            Else
                ' Example: maximum 350 has 3 digits, so MaxSize and MinSize are both 350/21, about
                ' 16.7.
                Dim maximo = DataTable.MaxValue(colXActual.FieldName)
                Dim maximoEntero = CInt(maximo).ToString.Count
                MaxSize = maximo / (maximoEntero * 7)
                MinSize = MaxSize
                hintPattern = $"{colXActual.Alias} : {{A:{colXActual.StringFormat}}} {vbCrLf}{colYActual.Alias} : {{V:{colYActual.StringFormat}}}"
            End If
        End If

        ' A zero size (for example, an average of 0) is replaced by 1 so the bubbles stay visible.
        If MaxSize = 0 Then
            MaxSize = 1
        End If
        If MinSize = 0 Then
            MinSize = 1
        End If

        bubbleSerie.MaxSize = MaxSize
        bubbleSerie.MinSize = MinSize

        DirectCast(bubbleSerie, XYSeries2D).CrosshairLabelPattern = hintPattern

        ' Points are added by hand below, but AplicarCorreccionesDeOrden compares this member with
        ' the order column's FieldName.
        bubbleSerie.ArgumentDataMember = aliasX

        ' A null weight becomes 0. ToolTipHint carries the dimension value, or "NULL", which the
        ' legend and crosshair customizations show for Bubble panels.
        For Each row In RowsOrdenadas()
            Dim p = NewSeriesPoint(row(aliasX), row(aliasY), row)

            Dim size As Double = 0
            If Not row.IsNull(aliasSize) Then
                size = CDbl(row(aliasSize))
            End If

            BubbleSeries2D.SetWeight(p, size)

            If Not row.IsNull(aliasDimension) Then
                p.ToolTipHint = row(aliasDimension)
            Else
                p.ToolTipHint = "NULL"
            End If

            bubbleSerie.Points.Add(p)
        Next

        Diagram.Series.Add(bubbleSerie)
    End Sub

    ''' <summary>
    ''' Maps indicators to low, high and open in that order. With three indicators, close reuses
    ''' open; with four, the fourth is close. The point value is NaN because the financial values
    ''' are set through the separate setters.
    ''' </summary>
    Private Sub ConstruirGraficoStock()
        Dim firstDimension = DimensionesActuales(0)

        Dim colXActual = IndicadoresActuales.ElementAt(0)
        Dim colYActual = IndicadoresActuales.ElementAt(1)
        Dim colWActual = IndicadoresActuales.ElementAt(2)

        Dim financialSerie = DirectCast(ChartFactory.CreateSeriesInstanceByPanelType(Me.PanelType), FinancialSeries2D)

        Dim aliasX = firstDimension.FieldName
        Dim aliasLow = colXActual.FieldName
        Dim aliasHigh = colYActual.FieldName
        Dim aliasOpen = colWActual.FieldName

        Dim aliasClose As String = Nothing

        If IndicadoresActuales.Count = 3 Then
            aliasClose = aliasOpen

        ElseIf IndicadoresActuales.Count = 4 Then
            aliasClose = IndicadoresActuales.ElementAt(3).FieldName
        End If


        For Each row In RowsOrdenadas()
            Dim p = NewSeriesPoint(row(aliasX), CObj(Double.NaN), row)

            FinancialSeries2D.SetLowValue(p, CDbl(row(aliasLow)))
            FinancialSeries2D.SetHighValue(p, CDbl(row(aliasHigh)))
            FinancialSeries2D.SetOpenValue(p, CDbl(row(aliasOpen)))
            FinancialSeries2D.SetCloseValue(p, CDbl(row(aliasClose)))

            financialSerie.Points.Add(p)
        Next
        ' Labels show the close value with the first indicator's format, and the Y axis is
        ' formatted from that same (low) column.
        financialSerie.Label.TextPattern = $"{{CV:{colXActual.StringFormat}}}"

        XYDiagram2D.EstablecerFormatoYTituloEjeX(firstDimension)
        XYDiagram2D.EstablecerFormatoEjeY(colXActual)

        Diagram.Series.Add(financialSerie)
    End Sub
    ''' <summary>
    ''' One series per distinct value of one dimension, with arguments from the other; swapping
    ''' exchanges their roles. Only the first indicator is plotted.
    ''' </summary>
    Private Sub ConstruirGraficoDeDosDimensiones()
        Dim colPrimeraDimension = DimensionesActuales(0)
        Dim colSegundaDimension = DimensionesActuales(1)

        Dim colIndicador = IndicadoresActuales(0)

        If EsDiagramaXY() Then
            XYDiagram2D.EstablecerFormatoYTituloEjeY(colIndicador)
            ' The format comes from the argument dimension, and the X title is then removed by the
            ' next call.
            XYDiagram2D.EstablecerFormatoYTituloEjeX(If(ArgumentosIntercambiados, colSegundaDimension, colPrimeraDimension))
            XYDiagram2D.EstablecerTituloEjeX(Nothing)
        End If

        Dim dimensionAliasX As String
        Dim dimensionAliasY As String

        If ArgumentosIntercambiados Then
            dimensionAliasX = colSegundaDimension.FieldName
            dimensionAliasY = colPrimeraDimension.FieldName
        Else
            dimensionAliasX = colPrimeraDimension.FieldName
            dimensionAliasY = colSegundaDimension.FieldName
        End If

        Dim seriesDict = New Dictionary(Of String, Series)

        Dim pattern As String = $"{{S}} - {{A}} : {{V:{colIndicador.StringFormat}}} ({{VP:##.##%}})"

        Dim aliasY = colIndicador.FieldName

        Dim stringFormat = IndicadoresActuales.First.StringFormat
        Dim indicadorPattern As String = $"{{V:{stringFormat}}}"

        Dim crosshairPattern = $"{{S}} : {{V:{stringFormat}}}"

        ' Global argument order shared by all series, built while walking the ordered rows. An
        ' argument of an existing series is placed relative to the argument of that series' last
        ' point, so each series' own order is respected.
        Dim argumentosOrdenados = New List(Of Object)

        For Each Row In RowsOrdenadas()
            Dim argument = Row(dimensionAliasX)
            Dim value = Row(aliasY)
            Dim serieKey = Row(dimensionAliasY)

            ' Series are keyed by string, so a DBNull key becomes "NULL", and values with the same
            ' text share one series.
            Dim serieKeyStr = If(serieKey Is DBNull.Value, "NULL", serieKey.ToString)
            Dim serie As Series
            If seriesDict.ContainsKey(serieKeyStr) Then
                serie = seriesDict.Item(serieKeyStr)
                argumentosOrdenados.AddOrMoveAfter(argument, ChartFactory.CurrentArgument(serie.Points.Last))
            Else
                serie = ChartFactory.CreateSeriesInstanceByPanelType(Me.PanelType)
                serie.DisplayName = serieKeyStr
                serie.ToolTipPointPattern = pattern

                If EsDiagramaXY() Then
                    serie.Label.TextPattern = indicadorPattern
                    DirectCast(serie, XYSeries2D).CrosshairLabelPattern = crosshairPattern
                End If

                argumentosOrdenados.AddIfNotExists(argument)

                seriesDict.Add(serieKeyStr, serie)

            End If
            serie.Points.Add(NewSeriesPoint(argument, value, Row))

        Next

        ' Pads every series with a NaN point for each missing argument, inserted at that
        ' argument's global index. Example: order [Jan, Feb, Mar] and a series with only Mar gets
        ' Jan at 0 and Feb at 1. This works because the index runs in ascending order.
        For Each iSerie In seriesDict.Values
            If iSerie.Points.Count < argumentosOrdenados.Count Then
                For i As Integer = 0 To argumentosOrdenados.Count - 1
                    Dim arg = argumentosOrdenados(i)

                    If Not iSerie.Points.Any(Function(point) PointArgumentIs(point, arg)) Then
                        iSerie.Points.Insert(i, NewSeriesPoint(arg, CObj(Double.NaN), Nothing))
                    End If
                Next
            End If
        Next


        Diagram.Series.AddRange(seriesDict.IteratorValues(Of Series)())
    End Sub
    ''' <summary>
    ''' Handles zero or one dimension with any number of indicators. Without swapping there is one
    ''' series per indicator; when swapped there is one series per table column.
    ''' </summary>
    Private Sub ConstruirGraficoDeNIndicadores()
        Dim indicadoresPreString = "{0}"
        Dim crosshairPattern As String = "{{S}} : {{V:{0}}}"

        ' A funnel with no dimension is filled by the factory straight from the table; selection
        ' is off because its points have no source rows here.
        If DimensionesActuales.Count = 0 AndAlso PanelType = PanelType.Funnel Then
            grafico.SelectionMode = ElementSelectionMode.None
            Dim serie = ChartFactory.CreateSeriesInstanceByPanelType(Me.PanelType)
            ChartFactory.PopulateFunnelWithoutDimensions(serie, DataTable)
            Diagram.Series.Add(serie)
            Return
        End If

        ' Single throws unless exactly one dimension remains, for example zero dimensions on a
        ' non-funnel panel; ActualizarGrafico catches it.
        Dim firstDimension = DimensionesActuales.Single

        Dim pattern As String = "{{S}} - {{A}} : {{V:{0}}} ({{VP:##.##%}})"
        Dim legendPattern As String = "{0} - {{A}} : {{V}} ({{VP:##.##%}})"

        ' When every indicator is marked secondary, they are all treated as primary. The reference
        ' check below then prevents a secondary axis from being created.
        Dim indicadoresNormales = IndicadoresActuales.Where(Function(i) i.ChartShowOnSecondaryAxis = False).ToList
        Dim indicadoresSecundarios = IndicadoresActuales.Where(Function(i) i.ChartShowOnSecondaryAxis = True).ToList

        If indicadoresNormales.Count = 0 Then
            indicadoresNormales = indicadoresSecundarios
        End If

        Dim verticalAxis As SecondaryAxisY2D
        If EsDiagramaXY() Then
            ' The Y title is shown only for a single primary indicator; with several, only the
            ' first one's format is applied.
            If indicadoresNormales.Count = 1 Then
                XYDiagram2D.EstablecerFormatoYTituloEjeY(indicadoresNormales.Single)
            Else
                XYDiagram2D.EstablecerFormatoEjeY(indicadoresNormales.First)
                XYDiagram2D.EstablecerTituloEjeY(Nothing)
            End If

            If ArgumentosIntercambiados Then
                XYDiagram2D.EstablecerFormatoYTituloEjeX(Nothing)
            Else
                XYDiagram2D.EstablecerTituloEjeX(Nothing)
                XYDiagram2D.EstablecerFormatoEjeX(ColumnaEjeX)
            End If

            ' Creates at most one secondary axis per build, titled only when it holds a single
            ' indicator.
            If indicadoresSecundarios.Count > 0 AndAlso Not indicadoresNormales Is indicadoresSecundarios Then
                verticalAxis = CrearEjeYSecundario()
                If indicadoresSecundarios.Count = 1 Then
                    verticalAxis.EstablecerFormatoEjeY(indicadoresSecundarios.Single)
                    verticalAxis.EstablecerTituloEje(indicadoresSecundarios.Single)
                Else
                    verticalAxis.EstablecerFormatoEjeY(indicadoresSecundarios.First)
                End If
            End If
        End If

        If IndicadoresActuales.Count = 1 Then
            indicadoresPreString = firstDimension.Alias
            crosshairPattern = "{{A}} : {{V:{0}}}"
            pattern = "{{A}} : {{V:{0}}} ({{VP:##.##%}})"
            legendPattern = $"{{{{S}}}} - {{{{A}}}} : {{{{V:{IndicadoresActuales.Single.StringFormat}}}}} ({{{{VP:##.##%}}}})"
        End If

        Dim seriesPorIndicador As Dictionary(Of QueryColumn, Series)

        If Not ArgumentosIntercambiados Then
            seriesPorIndicador = New Dictionary(Of QueryColumn, Series)

            For Each col As QueryColumn In IndicadoresActuales
                Dim s As Series
                ' An indicator's own series type is used only when both it and the panel are
                ' axis-based; otherwise every series follows the panel type.
                If col.ChartSerieType.EsDeEjes AndAlso PanelType.EsDeEjes Then
                    s = ChartFactory.CreateSeriesInstanceByPanelType(col.ChartSerieType)
                Else
                    s = ChartFactory.CreateSeriesInstanceByPanelType(Me.PanelType)
                End If
                s.DisplayName = String.Format(indicadoresPreString, col.Alias)
                s.ToolTipPointPattern = String.Format(pattern, col.StringFormat)

                seriesPorIndicador.Add(col, s)

                If EsDiagramaXY() Then
                    s.Label.TextPattern = $"{{V:{col.StringFormat}}}"
                    DirectCast(s, XYSeries2D).CrosshairLabelPattern = String.Format(crosshairPattern, col.StringFormat)
                    ' Applies only when a secondary axis exists; every secondary series goes onto
                    ' the first secondary axis.
                    If SeDebeMeterEnEjeSecundario(col) Then
                        MeterSerieEnEjeSecundario(s, col)
                    End If
                End If
            Next

            ' Rows that repeat a dimension value do not add a second point: CombineValue merges
            ' the value into the existing one. This is also why SingleOrDefault finds at most one
            ' match.
            For Each row As DataRow In RowsOrdenadas()
                For Each kv In seriesPorIndicador
                    Dim col = kv.Key
                    Dim s = kv.Value

                    Dim firstValue = row(firstDimension.FieldName)

                    Dim point = s.Points.SingleOrDefault(Function(p) ChartFactory.IsUsingArgument(p, firstValue))

                    If point Is Nothing Then
                        s.Points.Add(NewSeriesPoint(firstValue, row(col.FieldName), row))
                    Else
                        ChartFactory.CombineValue(point, EnsureNumber(row(col.FieldName)))
                    End If
                Next
            Next
            Diagram.Series.AddRange(seriesPorIndicador.IteratorValues(Of Series)())
        Else
            'si los argumentos estan intercambiados solo hay un indicador
            grafico.SelectionMode = ElementSelectionMode.None

            Dim seriesByColumn = New Dictionary(Of DataColumn, Series)
            For i As Int32 = 1 To DataTable.Columns.Count - 1
                Dim col = DataTable.Columns(i)

                Dim ser = ChartFactory.CreateSeriesInstanceByPanelType(Me.PanelType)

                ser.DisplayName = col.ColumnName
                ser.ToolTipPointPattern = String.Format(legendPattern, ser.DisplayName)
                seriesByColumn.Add(col, ser)
            Next

            For Each row As DataRow In RowsOrdenadas()
                For Each kv In seriesByColumn
                    kv.Value.Points.Add(NewSeriesPoint(row(firstDimension.FieldName), row(kv.Key), row))
                Next
            Next
            Diagram.Series.AddRange(seriesByColumn.IteratorValues(Of Series)())
        End If


    End Sub

    ''' <summary>
    ''' DBNull becomes NaN, giving an empty point. Any other value goes through CDbl, which throws
    ''' for non-numeric text.
    ''' </summary>
    Private Shared Function EnsureNumber(ByVal value As Object) As Double
        If TypeOf value Is DBNull Then
            Return Double.NaN
        Else
            Return CDbl(value)
        End If
    End Function
    ''' <summary>
    ''' The argument type chooses the point's argument scale: date, number (as Double) or text. Tag
    ''' keeps the source row; the filler points from the two-dimension builder carry Nothing.
    ''' </summary>
    Private Shared Function NewSeriesPoint(ByVal argument As Object, ByVal value As Object, ByVal row As DataRow) As SeriesPoint
        Dim d As Double = EnsureNumber(value)
        Dim retVal As SeriesPoint
        If TypeOf argument Is DateTime Then
            retVal = New SeriesPoint(CType(argument, DateTime), d)
        ElseIf argument.GetType.IsNumericType Then
            retVal = New SeriesPoint(CDbl(argument), d)
        Else
            retVal = New SeriesPoint(argument.ToString, d)
        End If
        retVal.Tag = row
        Return retVal
    End Function
    ''' <summary>
    ''' Uses the same three branches as NewSeriesPoint, so a filler argument is compared in the form
    ''' it was stored.
    ''' </summary>
    Private Shared Function PointArgumentIs(ByVal point As SeriesPoint, ByVal argument As Object) As Boolean
        If TypeOf argument Is DateTime Then
            Return point.DateTimeArgument = argument
        ElseIf argument.GetType.IsNumericType Then
            Return point.NumericalArgument = argument
        Else
            Return point.ActualArgument = argument.ToString
        End If
    End Function
    ''' <summary>
    ''' LimpiarGrafico clears the secondary axes on each rebuild, and ConstruirGraficoDeNIndicadores
    ''' calls this at most once, so a build has at most one.
    ''' </summary>
    Private Function CrearEjeYSecundario() As SecondaryAxisY2D
        Dim newEje As New SecondaryAxisY2D
        XYDiagram2D.SecondaryAxesY.Add(newEje)
        Return newEje
    End Function
    ''' <summary>
    ''' False when no secondary axis was created, even if the column is marked for one.
    ''' </summary>
    Private Function SeDebeMeterEnEjeSecundario(ByVal col As QueryColumn)
        Return col.ChartShowOnSecondaryAxis AndAlso XYDiagram2D.SecondaryAxesY.Count > 0
    End Function
    Private Sub MeterSerieEnEjeSecundario(ByVal serie As Series, ByVal col As QueryColumn)
        XYDiagram2D.SetSeriesAxisY(serie, XYDiagram2D.SecondaryAxesY(0))
    End Sub
    Public Function EsDiagramaXY() As Boolean
        Return TypeOf Diagram Is XYDiagram2D
    End Function

    ''' <summary>
    ''' Three indicators, or a MapCircular panel, mean the bubbles carry a dimension hint that the
    ''' legend and crosshair show.
    ''' </summary>
    Private Function EsCustomBubbleChart()
        Return IndicadoresActuales.Count = 3 Or PanelType = PanelType.MapCircular
    End Function

    ''' <summary>
    ''' The raw flag is interpreted per panel type and applies only when the panel type permits
    ''' swapping.
    ''' </summary>
    Public ReadOnly Property ArgumentosIntercambiados() As Boolean
        Get
            Return PanelType.SentidoRealArgumentosIntercambiados(ArgumentsSwapped) AndAlso PanelType.PermiteIntercambiarArgumentos
        End Get
    End Property
    ''' <summary>
    ''' Bubble panels customize only in the custom-bubble case; other panels customize when
    ''' arguments are swapped and the chart is not two-dimensional.
    ''' </summary>
    Private Function ShouldCustomLegend() As Boolean
        If PanelType = PanelType.Bubble Then
            Return EsCustomBubbleChart()
        ElseIf Not EsGraficoDosDimensiones AndAlso ArgumentosIntercambiados Then
            Return True
        End If
        Return False
    End Function

    Private Function ColumnaOrden() As QueryColumn
        Return ColumnsSource.ColumnaOrden(ArgumentosIntercambiados)
    End Function
    ''' <summary>
    ''' Without explicit order columns, rows sort by the X-axis column; with neither, table order is
    ''' kept. With several dimensions and a measure as first order column, rows are grouped by X
    ''' value and the groups are ordered by their measure sum. Example: A has rows 5 and 1, B has
    ''' row 2. Sums are A = 6 and B = 2, giving B2, A1, A5. Descending reverses the whole sequence:
    ''' A5, A1, B2.
    ''' </summary>
    Private Function RowsOrdenadas() As IEnumerable(Of DataRow)
        Dim columnasOrden = ColumnsSource.ColumnasOrden.Cast(Of QueryColumn).ToList
        Dim colEjeX = ColumnaEjeX()
        Dim dimensiones = ColumnsSource.Dimensiones
        Dim OrderedRows = DataTable.DataRows

        If columnasOrden.Count = 0 AndAlso colEjeX IsNot Nothing Then
            columnasOrden = {colEjeX}.ToList
        End If

        Dim firstOrden = columnasOrden.FirstOrDefault

        If dimensiones.Count > 1 AndAlso firstOrden IsNot Nothing AndAlso firstOrden.IsMeasure Then
            Dim aliasEjeX = colEjeX.FieldName
            Dim aliasOrden = firstOrden.FieldName

            ' Nulls are left out of each group's sum, and CInt rounds each value before adding.
            Dim ordenEntreSeries = (From r As DataRow In DataTable.Rows
                                    Group r By Key = r(aliasEjeX) Into Group
                                    Select Key,
                                           Suma = (From row In Group
                                                   Let value = row(aliasOrden)
                                                   Where value IsNot DBNull.Value
                                                   Select value).Sum(Function(v) CInt(v)),
                                           Contado = Group.Count
                                    Order By Suma
                                    Select Key).ToList

            ' Within a group, a null order value becomes Nothing, which sorts before any value in
            ' ascending order.
            Dim argumentOrden = From r As DataRow In DataTable.Rows
                                Let argumento = r(aliasEjeX)
                                Let orderValue = If(r(aliasOrden) Is DBNull.Value, Nothing, r(aliasOrden))
                                Order By ordenEntreSeries.IndexOf(argumento), orderValue
                                Select r

            OrderedRows = If(firstOrden.ModoOrden = OrderMode.Desc,
                             argumentOrden.Reverse,
                             argumentOrden)
        ElseIf columnasOrden.Count > 0 Then
            ' The first selector starts with OrderBy. Later ones receive an IOrderedEnumerable, so
            ' the ThenBy overload is chosen and earlier keys keep priority.
            Dim firstImplicitOrderByDimensionSelector = New OrderRowsByColumnSelector(columnasOrden.First)
            Dim sortedRows = firstImplicitOrderByDimensionSelector.Sort(OrderedRows)

            For i As Int32 = 1 To columnasOrden.Count - 1
                Dim iOrderByDimensionSelector = New OrderRowsByColumnSelector(columnasOrden.ElementAt(i))
                sortedRows = iOrderByDimensionSelector.Sort(sortedRows)
            Next
            OrderedRows = sortedRows
        End If

        Return OrderedRows
    End Function
    Private Function ColumnaEjeX() As QueryColumn
        Return ColumnsSource.ColumnaPrimeraDimensionEfectiva(ArgumentosIntercambiados)
    End Function
    ''' <summary>
    ''' Only XY diagrams whose first series has a date or numeric argument scale are affected.
    ''' Series switch to a qualitative scale, or the X axis is reversed, depending on the argument
    ''' type and the order column.
    ''' </summary>
    Private Sub AplicarCorreccionesDeOrden()
        Dim firstSerie = Diagram.Series.FirstOrDefault

        If EsDiagramaXY() AndAlso firstSerie IsNot Nothing AndAlso (firstSerie.ActualArgumentScaleType = ScaleType.DateTime Or firstSerie.ActualArgumentScaleType = ScaleType.Numerical) Then

            Dim col = ColumnaOrden()

            Dim firstPoint = firstSerie.Points?.FirstOrDefault
            Dim argument = If(firstPoint IsNot Nothing, ChartFactory.CurrentArgument(firstPoint), Nothing)
            Dim isData = TypeOf argument Is DateTime Or TypeOf argument Is Date
            Dim pointsAreDateWithTime = Function() As Boolean
                                            If isData Then
                                                Return firstSerie.Points.Any(Function(p) p.DateTimeArgument.IsDateWithTime)
                                            End If

                                            Return False
                                        End Function

            Dim isNumeric = argument IsNot Nothing AndAlso argument.GetType.IsNumericType
            ' Keeps only the format after the last colon. Example: "{A:dd/MM/yyyy}" becomes
            ' "dd/MM/yyyy".
            Dim argumentPattern As String = XYDiagram2D()?.ActualAxisX?.Label?.TextPattern

            If argumentPattern.IsNotNullOrEmpty AndAlso argumentPattern.Contains(":") Then
                argumentPattern = argumentPattern.Split(":").Last.TrimEnd("}"c)
            End If

            ' MapCircular: when the hints are times that all fall on one day, the series become
            ' qualitative using the axis format. A descending sort on the argument column reverses
            ' the axis.
            If PanelType = PanelType.MapCircular Then
                If (From p In firstSerie.Points Where TypeOf p.ToolTipHint Is DateTime AndAlso CDate(p.ToolTipHint).IsDateWithTime).Any AndAlso
                    (From p In firstSerie.Points Let d = CDate(p.ToolTipHint) Select d.Date).Distinct.Count <= 1 Then

                    Diagram.Series.ToList.ForEach(Sub(s) ChartFactory.SetQualitative(s, argumentPattern))
                End If

                ' Under Option Compare Text, this string comparison ignores case.
                If col IsNot Nothing AndAlso col.FieldName = firstSerie.ArgumentDataMember AndAlso
                    col.ModoOrden = OrderMode.Desc Then
                    XYDiagram2D.ActualAxisX.Reverse = True
                End If

                Return
            End If

            ' And binds tighter than OrElse: the condition is either "neither date nor number" or
            ' "dates that carry a time of day".
            If Not isData And Not isNumeric OrElse pointsAreDateWithTime() Then
                Diagram.Series.ToList.ForEach(Sub(s) ChartFactory.SetQualitative(s, argumentPattern))
            ElseIf col IsNot Nothing Then

                ' Ordered by a measure: switching to qualitative keeps the row order from
                ' RowsOrdenadas instead of ordering by argument value. A pattern is passed only
                ' for dates. A descending dimension order reverses the axis instead.
                If col.IsMeasure Then
                    Diagram.Series.ToList.ForEach(Sub(s) ChartFactory.SetQualitative(s, If(isData, argumentPattern, Nothing)))
                ElseIf col.ModoOrden = OrderMode.Desc Then
                    XYDiagram2D.ActualAxisX.Reverse = True
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Series that are not XYSeries, such as pies and funnels.
    ''' </summary>
    Private Function SeriesSinEjes() As IEnumerable(Of Series)
        Return Diagram.Series.Where(Function(s) TryCast(s, XYSeries) Is Nothing)
    End Function
    Private Function SeriePlantillaEsSinEjes() As Boolean
        Dim serieType = ChartFactory.TipoGraficoDevExpress(PanelType)
        Return serieType Is GetType(PieSeries2D) OrElse serieType Is GetType(FunnelSeries2D)
    End Function
    ''' <summary>
    ''' Runs from Finally, so it also runs after aborted or failed builds; any exception here is
    ''' ignored. Pie titles and shared colors apply only when several axis-less series come from a
    ''' pie or funnel template; nested donuts get colors but no titles.
    ''' </summary>
    Private Sub CompletarUltimosDetalles()
        Try
            If Diagram.Series.Count > 0 Then
                AplicarCorreccionesDeOrden()

                If SeriesSinEjes.Count > 1 AndAlso SeriePlantillaEsSinEjes() Then
                    If ChartFactory.TipoGraficoDevExpress(PanelType) IsNot GetType(NestedDonutSeries2D) Then
                        EstablecerTitulosEnGraficosTarta()
                    End If
                    GuardarPaletaColoresParaGraficosTarta()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Bubble: the legend and label show the hint, which is the dimension value. Otherwise, when a
    ''' point's argument equals an indicator's FieldName, the label uses that indicator's format.
    ''' Example: N2 with 3.14159 gives "3.14".
    ''' </summary>
    Private Sub CustomizarLeyendaDePunto(e As CustomDrawSeriesPointEventArgs)
        If PanelType = PanelType.Bubble Then

            Dim s = DirectCast(e.Series, BubbleSeries2D)
            e.LegendText = e.SeriesPoint.ToolTipHint
            e.LabelText = e.LegendText
        Else
            Dim col = IndicadoresActuales.SingleOrDefault(Function(c) c.FieldName.Equals(e.SeriesPoint.Argument))
            If col IsNot Nothing Then
                Dim stringFormat = $"{{0:{col.StringFormat}}}"
                e.LabelText = String.Format(stringFormat, e.SeriesPoint.Value)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs for each drawn point; skipped while LimpiarGrafico clears. Any exception is ignored so
    ''' drawing continues.
    ''' </summary>
    Private Sub grafico_CustomDrawSeriesPoint(ByVal sender As Object, ByVal e As CustomDrawSeriesPointEventArgs)
        Try
            If Not EstaVaciando AndAlso PanelType.EsGrafico Then
                If ShouldCustomLegend() Then
                    CustomizarLeyendaDePunto(e)
                End If

                If SeriePlantillaEsSinEjes() AndAlso Diagram.Series.Count > 1 Then
                    EstablecerColoresParaGraficosTarta(e)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Acts only when the crosshair shows one group. For custom bubbles, the hint is prepended as
    ''' an extra line. For swapped single-dimension XY charts, the header text is matched to an
    ''' indicator's FieldName to pick the value format; with no match, the event is marked handled.
    ''' </summary>
    Private Sub grafico_CustomDrawCrosshair(sender As Object, e As CustomDrawCrosshairEventArgs)
        Try
            If e.CrosshairElementGroups.Count = 1 Then
                If PanelType = PanelType.Bubble Then
                    Dim elem = e.CrosshairElementGroups.Single.CrosshairElements.Single

                    If EsCustomBubbleChart() AndAlso Not String.isNullOrEmpty(elem.SeriesPoint.ToolTipHint) Then
                        elem.LabelElement.Text = elem.SeriesPoint.ToolTipHint & vbCrLf & elem.LabelElement.Text
                    End If

                ElseIf ArgumentosIntercambiados AndAlso EsDiagramaXY() AndAlso DimensionesActuales.count = 1 Then
                    Dim col = IndicadoresActuales.SingleOrDefault(Function(ind) ind.FieldName.Equals(e.CrosshairElementGroups.Single.HeaderElement.Text))
                    If col IsNot Nothing Then
                        For Each iserie In e.CrosshairElementGroups.Single.CrosshairElements
                            DirectCast(iserie.Series, XYSeries2D).CrosshairLabelPattern = $"{{S}} : {{V:{col.StringFormat}}}"
                        Next
                    Else
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Colors points by argument, so the same category has the same color in every pie. Legend text
    ''' is blanked for all but the first point of each argument, compared by reference, so each
    ''' category appears once in the legend.
    ''' </summary>
    Private Sub EstablecerColoresParaGraficosTarta(ByVal e As CustomDrawSeriesPointEventArgs)
        Dim argument = e.SeriesPoint.Argument

        If ColoresParaSeries.ContainsKey(argument) Then
            e.DrawOptions.Color = ColoresParaSeries.Item(argument)
        End If

        If LegendPointsToShow IsNot Nothing AndAlso LegendPointsToShow.FirstOrDefault(Function(p) Object.ReferenceEquals(p, e.SeriesPoint)) Is Nothing Then
            e.LegendText = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Example: pies with arguments {B, A} and {A, C} give the sorted distinct list A, B, C, which
    ''' receive palette colors 0, 1 and 2. Each argument's legend point is its first occurrence in
    ''' series order.
    ''' </summary>
    Private Sub GuardarPaletaColoresParaGraficosTarta()
        Dim puntos = Diagram.Series.SelectMany(Function(s) s.Points.Cast(Of SeriesPoint))

        Dim argumentos = (From p In puntos
                          Order By p.Argument
                          Select p.Argument).Distinct.ToList

        ColoresParaSeries.Clear()

        For i As Int32 = 0 To argumentos.Count - 1
            ColoresParaSeries.Add(argumentos(i), Palette(i))
        Next

        LegendPointsToShow = argumentos.Select(Function(arg) puntos.First(Function(p) p.Argument = arg)).ToList
    End Sub
    ''' <summary>
    ''' Clearing first keeps repeated rebuilds from stacking titles; each pie gets its series name
    ''' below it.
    ''' </summary>
    Private Sub EstablecerTitulosEnGraficosTarta()
        For Each s As Object In SeriesSinEjes()
            s.Titles.Clear()
            s.Titles.Add(New DevExpress.Xpf.Charts.Title() With {
                                    .Content = s.DisplayName,
                                    .Dock = System.Windows.Controls.Dock.Bottom,
                                    .HorizontalAlignment = System.Windows.HorizontalAlignment.Center,
                                    .FontSize = 12,
                                    .VerticalAlignment = System.Windows.VerticalAlignment.Center
            })
        Next
    End Sub

    ''' <summary>
    ''' Captures one order column's field, direction and optional value list. The two Sort overloads
    ''' chain as OrderBy followed by ThenBy.
    ''' </summary>
    Private Class OrderRowsByColumnSelector
        Public Sub New(col As QueryColumn)
            Me.Field = col.FieldName
            Me.UseValueList = col.HasListOfValues
            Me.IsDescending = (col.ModoOrden = OrderMode.Desc)
            Me.ValueList = col.ListOfValues()
        End Sub
        Public Field As String
        Public UseValueList As Boolean
        Public IsDescending As Boolean
        Public ValueList As List(Of Object)

        Public Function Sort(ByVal rows As IEnumerable(Of DataRow)) As IOrderedEnumerable(Of DataRow)
            If IsDescending Then
                Return rows.OrderByDescending(AddressOf RowsOrderValueSelector)
            Else
                Return rows.OrderBy(AddressOf RowsOrderValueSelector)
            End If
        End Function
        Public Function Sort(ByVal rows As IOrderedEnumerable(Of DataRow)) As IOrderedEnumerable(Of DataRow)
            If IsDescending Then
                Return rows.ThenByDescending(AddressOf RowsOrderValueSelector)
            Else
                Return rows.ThenBy(AddressOf RowsOrderValueSelector)
            End If
        End Function
        ''' <summary>
        ''' DBNull becomes Nothing. With a value list, the key is the value's index in the list, so
        ''' rows follow list order. Example: [Low, Medium, High] gives High a key of 2, and a value
        ''' not in the list gets -1, which sorts first when ascending.
        ''' </summary>
        Private Function RowsOrderValueSelector(ByVal row As DataRow) As Object
            Dim value As Object = row(Me.Field)
            If value Is DBNull.Value Then
                value = Nothing
            End If
            If Me.UseValueList Then
                Return Me.ValueList.IndexOf(value)
            End If
            Return value
        End Function
    End Class

End Class
End Namespace
