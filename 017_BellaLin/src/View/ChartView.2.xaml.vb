' Renders a DataTable as a DevExpress chart and rebuilds its diagram and series from scratch when
' the panel type, the column collection or one of its events, the swap flag or an explicit refresh
' asks for it. ActualizarGrafico is the single entry point. It clears the diagram and checks the
' columns, then picks one of four builders by dimension count and panel type, and finishes with
' ordering and pie-colour corrections in CompletarUltimosDetalles. Each builder reads the
' dimension and indicator lists captured by ActualizarColumnasActuales and walks the rows returned
' by RowsOrdenadas, turning rows into SeriesPoint objects that keep their DataRow in Tag so the
' chart selection maps back to rows. Draw-time handlers attached on Loaded then adjust point
' labels, crosshair text and shared pie colours from the same state, and Option Compare Text makes
' every = string comparison in this file case-insensitive.
Option Compare Text

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading
Imports ValmeZo
Imports BellaLin.Models
Imports Sydadex.Sql
Imports DorsaVel.Reports
Imports DevExpress.Xpf.Charts

Namespace BellaLin.View
''' <summary>
''' Lógica de interacción para ChartView.xaml
''' </summary>
Partial Public Class ChartView
    Inherits ScrollViewer
    Implements IControlConSeleccion
    Implements IPanelContentView

    ''' <summary>
    ''' Attached Boolean flag on Range objects, False by default; the callback registered in the
    ''' shared constructor raises it to True for ranges whose parent is an AxisY2D, and nothing in
    ''' this class ever sets it back to False.
    ''' </summary>
    Public Shared ReadOnly IsAxisY2DRangeProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("IsAxisY2DRange", GetType(Boolean), GetType(Range),
        New FrameworkPropertyMetadata(False))

    Public Shared ReadOnly DataTableProperty As DependencyProperty = DependencyProperty.Register("DataTable",
                                               GetType(DataTable), GetType(ChartView))

    ''' <summary>
    ''' Runs once for the type and replaces the DataContext metadata for Range, so
    ''' RangeDataContext_Changed fires every time any Range receives a new data context.
    ''' </summary>
    Shared Sub New()
        FrameworkContentElement.DataContextProperty.OverrideMetadata(GetType(Range), New FrameworkPropertyMetadata(AddressOf RangeDataContext_Changed))
    End Sub

    ''' <summary>
    ''' The parent is inspected only when the data context changes, so a range that ends up under an
    ''' AxisY2D without a later data context change keeps its previous flag value.
    ''' </summary>
    Private Shared Sub RangeDataContext_Changed(obj As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim rango As Range = CType(obj, Range)
        If TypeOf rango.Parent Is AxisY2D Then
            rango.SetValue(IsAxisY2DRangeProperty, True)
        End If
    End Sub

    Public Property DataTable As DataTable
        Get
            Return GetValue(DataTableProperty)
        End Get
        Set(ByVal value As DataTable)
            SetValue(DataTableProperty, value)
        End Set
    End Property

    Public Shared ReadOnly DiagramProperty As DependencyProperty = DependencyProperty.Register("Diagram",
                                               GetType(Diagram), GetType(ChartView))

    Public Property Diagram As Diagram
        Get
            Return GetValue(DiagramProperty)
        End Get
        Set(ByVal value As Diagram)
            SetValue(DiagramProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for any diagram that is not an XYDiagram2D; most callers check EsDiagramaXY
    ''' first and then use the axes of the returned diagram.
    ''' </summary>
    Friend Function XYDiagram2D() As XYDiagram2D
        Return TryCast(Diagram, XYDiagram2D)
    End Function

    Public Shared ReadOnly PanelTypeProperty As DependencyProperty = DependencyProperty.Register("PanelType",
                                               GetType(PanelType), GetType(ChartView),
                                               New FrameworkPropertyMetadata(AddressOf PanelType_Changed))

    Public Property PanelType As PanelType
        Get
            Return GetValue(PanelTypeProperty)
        End Get
        Set(ByVal value As PanelType)
            SetValue(PanelTypeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Work happens only when the new panel type is a chart type. The diagram is replaced only when
    ''' it is missing or its type differs from the one ChartFactory maps the panel type to, so two
    ''' panel types that share a diagram type keep the same diagram instance and its axes; the
    ''' series are rebuilt in both cases.
    ''' </summary>
    Private Shared Sub PanelType_Changed(obj As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim cv As ChartView = CType(obj, ChartView)
        If cv.PanelType.EsGrafico() AndAlso e.NewValue IsNot e.OldValue Then
            If cv.Diagram Is Nothing OrElse cv.Diagram.GetType IsNot ChartFactory.DiagramTypeFromPanelType(cv.PanelType) Then
                cv.Diagram = ChartFactory.CreateDiagramByPanelType(cv.PanelType)
            End If
            cv.ActualizarGrafico()
        End If
    End Sub

    Public Shared ReadOnly ArgumentsSwappedProperty As DependencyProperty = DependencyProperty.Register(
                    "ArgumentsSwapped", GetType(Boolean), GetType(ChartView),
                    New FrameworkPropertyMetadata(AddressOf SwitchedArguments_Changed))

    Public Property ArgumentsSwapped As Boolean
        Get
            Return GetValue(ArgumentsSwappedProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ArgumentsSwappedProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' A swap only changes which columns feed the X axis and the series, so it is handled by a full
    ''' rebuild, which is skipped while DataContext is Nothing.
    ''' </summary>
    Private Shared Sub SwitchedArguments_Changed(obj As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim cv As ChartView = CType(obj, ChartView)
        If cv.DataContext IsNot Nothing Then
            cv.InterCambiarArgumentos()
        End If
    End Sub

    Public Shared ReadOnly PaletteProperty As DependencyProperty = DependencyProperty.Register(
                                                    "Palette", GetType(PredefinedPalette), GetType(ChartView))

    Public Property Palette As PredefinedPalette
        Get
            Return GetValue(PaletteProperty)
        End Get
        Set(ByVal value As PredefinedPalette)
            SetValue(PaletteProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ShowCrosshairLinesProperty As DependencyProperty = DependencyProperty.Register(
                                                    "ShowCrosshairLines", GetType(Boolean), GetType(ChartView),
                                                       New FrameworkPropertyMetadata(True))

    Public Property ShowCrosshairLines As Boolean
        Get
            Return GetValue(ShowCrosshairLinesProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShowCrosshairLinesProperty, value)
        End Set
    End Property


    Public Shared ReadOnly AlwaysShowZeroProperty As DependencyProperty = DependencyProperty.Register(
                                                "AlwaysShowZero", GetType(Boolean), GetType(ChartView))

    Public Property AlwaysShowZero As Boolean
        Get
            Return GetValue(AlwaysShowZeroProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(AlwaysShowZeroProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Default Nothing means the bound is left to the chart; changing either bound goes through
    ''' OnMinMaxValuePropertyChanged and reaches the axis right away, without waiting for the next
    ''' rebuild.
    ''' </summary>
    Public Shared ReadOnly MaxValueProperty As DependencyProperty = DependencyProperty.Register(
                                            "MaxValue", GetType(Double?), GetType(ChartView),
                                            New FrameworkPropertyMetadata(Nothing, AddressOf OnMinMaxValuePropertyChanged))

    ''' <summary>
    ''' Maximo valor del eje Y para zoom en el grafico
    ''' La vista del grafico se queda con el valor maximo y mínimo.
    ''' En cada actualizacion de grafico se setea el maximo y mínimo en el settings (PanelViewModel)
    ''' y se pasa usando dos variables de clase ( MaximoZoomActual y minimoZoomActual ).
    ''' Se deben conservar al cambiar de panel
    ''' Al final, ZOOM en el textbox
    ''' </summary>
    Public Property MaxValue As Double?
        Get
            Return GetValue(MaxValueProperty)
        End Get
        Set(ByVal value As Double?)
            SetValue(MaxValueProperty, value)
        End Set
    End Property

    Public Shared ReadOnly MinValueProperty As DependencyProperty = DependencyProperty.Register(
                                            "MinValue", GetType(Double?), GetType(ChartView),
                                            New FrameworkPropertyMetadata(Nothing, AddressOf OnMinMaxValuePropertyChanged))

    ''' <summary>
    ''' Minimo valor del eje Y para zoom en el grafico
    ''' </summary>
    ''' <remarks>No guarda la configuracion</remarks>
    Public Property MinValue As Double?
        Get
            Return GetValue(MinValueProperty)
        End Get
        Set(ByVal value As Double?)
            SetValue(MinValueProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Shared by MinValue and MaxValue; it pushes both current bounds to the Y axis and leaves the
    ''' series untouched.
    ''' </summary>
    Private Shared Sub OnMinMaxValuePropertyChanged(cv As ChartView, e As DependencyPropertyChangedEventArgs)
        cv.SetYAxisMinMax()
    End Sub

    ''' <summary>
    ''' Read-only outside the class: only code holding the key can set it, and
    ''' ActualizarCheckBoxEnLegenda recomputes it after each successful build.
    ''' </summary>
    Public Shared ReadOnly MostrarCheckBoxEnLegendaPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(
                                                    "MostrarCheckBoxEnLegenda", GetType(Boolean), GetType(ChartView),
                                                       New FrameworkPropertyMetadata(False))



    Public Property MostrarCheckBoxEnLegenda As Boolean
        Get
            Return GetValue(MostrarCheckBoxEnLegendaProperty)
        End Get
        Protected Set(value As Boolean)
            SetValue(MostrarCheckBoxEnLegendaPropertyKey, value)
        End Set
    End Property

    ''' <summary>
    ''' Example: a two-dimension chart whose second dimension has three distinct values builds three
    ''' series, so the checkboxes show; a chart with one series hides them.
    ''' </summary>
    Private Sub ActualizarCheckBoxEnLegenda()
        MostrarCheckBoxEnLegenda = Diagram.Series.Count > 1
    End Sub

    Public Shared ReadOnly ColumnsSourceProperty As DependencyProperty = DependencyProperty.Register(
                                                    "ColumnsSource", GetType(SydadexQueryColumnCollection), GetType(ChartView),
                                            New FrameworkPropertyMetadata(AddressOf ColumnsSource_Changed))

    Public Property ColumnsSource As SydadexQueryColumnCollection
        Get
            Return GetValue(ColumnsSourceProperty)
        End Get
        Set(ByVal value As SydadexQueryColumnCollection)
            SetValue(ColumnsSourceProperty, value)

        End Set
    End Property

    ''' <summary>
    ''' The four subscriptions move from the old collection to the new one, and each event triggers
    ''' a full rebuild; removing them from the old collection stops it from holding this view and
    ''' driving rebuilds after it has been replaced.
    ''' </summary>
    Private Shared Sub ColumnsSource_Changed(ByVal obj As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim cv As ChartView = DirectCast(obj, ChartView)
        If e.OldValue IsNot Nothing Then
            RemoveHandler DirectCast(e.OldValue, SydadexQueryColumnCollection).ColumnaOrdenada, AddressOf cv.OnColumnaOrdenada
            RemoveHandler DirectCast(e.OldValue, SydadexQueryColumnCollection).ChartSerieTypeChanged, AddressOf cv.OnTipoSerieEnColumnaCambiado
            RemoveHandler DirectCast(e.OldValue, SydadexQueryColumnCollection).ColumnVisibilityChanged, AddressOf cv.OnColumnVisibilityChanged
            RemoveHandler DirectCast(e.OldValue, SydadexQueryColumnCollection).ViewModels.ColumnTypeChanged, AddressOf cv.OnColumnTypeChanged
        End If
        If e.NewValue IsNot Nothing Then
            AddHandler DirectCast(cv.ColumnsSource, SydadexQueryColumnCollection).ColumnaOrdenada, AddressOf cv.OnColumnaOrdenada
            AddHandler cv.ColumnsSource.ChartSerieTypeChanged, AddressOf cv.OnTipoSerieEnColumnaCambiado
            AddHandler DirectCast(cv.ColumnsSource, SydadexQueryColumnCollection).ColumnVisibilityChanged, AddressOf cv.OnColumnVisibilityChanged
            AddHandler cv.ColumnsSource.ViewModels.ColumnTypeChanged, AddressOf cv.OnColumnTypeChanged
        End If
    End Sub

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The test flag lets ActualizarGrafico run without IsLoaded and makes it rethrow errors;
    ''' OnLoaded is called directly here instead of waiting for the Loaded event.
    ''' </summary>
    Public Sub New(usedInTest As Boolean)
        Me.New()
        Me.IsUsedInTest = usedInTest
        OnLoaded()
    End Sub

    Public Property IsUsedInTest As Boolean

    Public ReadOnly Property UpdateOnActivateView As Boolean = False Implements IPanelContentView.UpdateOnActivateView

    ''' <summary>
    ''' A rebuild requested before the control was loaded (UpdateOnLoaded, set by ActualizarGrafico)
    ''' runs now, but only when the table has columns. The draw handlers are attached on each load
    ''' and removed in OnUnloaded, so repeated load and unload cycles do not stack duplicate
    ''' handlers.
    ''' </summary>
    Private Sub OnLoaded() Handles Me.Loaded
        If UpdateOnLoaded AndAlso DataTable.Columns.Count > 0 Then
            ActualizarGrafico()
        End If
        AddHandler grafico.CustomDrawSeriesPoint, AddressOf grafico_CustomDrawSeriesPoint
        AddHandler grafico.CustomDrawCrosshair, AddressOf grafico_CustomDrawCrosshair
    End Sub

    Private Sub OnUnloaded() Handles Me.Unloaded
        RemoveHandler grafico.CustomDrawSeriesPoint, AddressOf grafico_CustomDrawSeriesPoint
        RemoveHandler grafico.CustomDrawCrosshair, AddressOf grafico_CustomDrawCrosshair
    End Sub

    ''' <summary>
    ''' Column ordering, column type, series type and visibility changes all lead to the same full
    ''' rebuild.
    ''' </summary>
    Private Sub OnColumnaOrdenada(ByVal sender As Object, ByVal e As EventArgs)
        ActualizarGrafico()
    End Sub

    Private Sub OnColumnTypeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ActualizarGrafico()
    End Sub

    Private Sub OnTipoSerieEnColumnaCambiado(ByVal sender As Object, ByVal e As EventArgs)
        ActualizarGrafico()
    End Sub

    Private Sub OnColumnVisibilityChanged(ByVal sender As Object, ByVal e As EventArgs)
        ActualizarGrafico()
    End Sub

    ''' <summary>
    ''' Snapshot of the useful dimensions and indicators. Every builder, the crosshair handler and
    ''' EsGraficoDosDimensiones read these two lists, so they must be refreshed before building;
    ''' ActualizarGrafico does this only after the column checks pass.
    ''' </summary>
    Private Sub ActualizarColumnasActuales()
        DimensionesActuales = CType(ColumnsSource, SydadexQueryColumnCollection).DimensionesUtiles.Cast(Of SydadexQueryColumn).ToList
        IndicadoresActuales = CType(ColumnsSource, SydadexQueryColumnCollection).IndicadoresUtiles.Cast(Of SydadexQueryColumn).ToList
    End Sub

    ''' <summary>
    ''' Only in Extended selection mode does the getter return the selected DataRow items, skipping
    ''' rows that are Deleted or Detached; in every other case it returns an empty array, never
    ''' Nothing. The setter discards its value.
    ''' </summary>
    Friend Property FilasSeleccionadas As IEnumerable(Of DataRow)
        Get
            If grafico.SelectedItems IsNot Nothing And grafico.SelectionMode = ElementSelectionMode.Extended Then
                Return (From item In grafico.SelectedItems.Cast(Of Object)()
                        Where TypeOf item Is DataRow
                        Let row = CType(item, DataRow)
                        Where row.RowState <> DataRowState.Deleted AndAlso Not row.RowState = DataRowState.Detached
                        Select row).ToList
            End If

            Return New DataRow() {}
        End Get
        Set(value As IEnumerable(Of DataRow))
        End Set
    End Property

    Public Sub ClearSelection()
        If grafico.SelectedItems IsNot Nothing Then
            chartView.grafico.SelectedItems.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The assignment is queued on the dispatcher at Render priority instead of running
    ''' immediately; rowViews must be castable to IList, because the cast happens inside the queued
    ''' call.
    ''' </summary>
    Public Sub SetSeleccion(rowViews As IEnumerable(Of DataRowView)) Implements IControlConSeleccion.SetSeleccion
        Dispatcher.BeginInvoke(Sub()
                                   grafico.SelectedItems = CType(rowViews, IList)
                               End Sub, DispatcherPriority.Render)
    End Sub

    ''' <summary>
    ''' True only for exactly two dimensions, while ActualizarGrafico sends any count above one to
    ''' the two-dimension builder.
    ''' </summary>
    Friend ReadOnly Property EsGraficoDosDimensiones As Boolean
        Get
            Return DimensionesActuales IsNot Nothing AndAlso DimensionesActuales.Count = 2
        End Get
    End Property

    Private Sub InterCambiarArgumentos()
        ActualizarGrafico()
    End Sub


    'Siempre regeneramos las series. No interesa buscar y cambiar las originales
    Friend Sub LimpiarGrafico()
        ' While this flag is set, grafico_CustomDrawSeriesPoint ignores draw events raised as the
        ' series are removed.
        EstaVaciando = True
        Diagram.Series.Clear()
        If EsDiagramaXY() Then
            XYDiagram2D.SecondaryAxesY.Clear()
            ' AplicarCorreccionesDeOrden may reverse the X axis for descending order; resetting it
            ' here keeps one build's reversal from carrying into the next.
            XYDiagram2D.ActualAxisX.Reverse = False
        End If
        EstaVaciando = False
    End Sub

    ''' <summary>
    ''' Runs only when the control is loaded or under test; otherwise the request is remembered for
    ''' OnLoaded. The order is: begin the batch init, apply the Y bounds, clear, check the columns,
    ''' capture them, build, then refresh the legend checkboxes. The Finally block always ends the
    ''' init and runs CompletarUltimosDetalles, even when the check rejected the columns or an error
    ''' cleared the chart.
    ''' </summary>
    Friend Sub ActualizarGrafico()
        If IsLoaded OrElse IsUsedInTest Then
            UpdateOnLoaded = False
            Try
                grafico.BeginInit()
                Diagram.Series.BeginInit()
                SetYAxisMinMax()
                LimpiarGrafico()
                ' A non-empty result from ComprobacionesGraficos means no builder runs and the
                ' chart stays empty after LimpiarGrafico.
                If Not (String.IsNullOrEmpty(DataPanel.ComprobacionesGraficos(ColumnsSource, DataTable, PanelType))) Then
                Else
                    ActualizarColumnasActuales()
                    grafico.SelectionMode = ElementSelectionMode.Extended
                    ' The order of these tests matters: dimension count is checked first, so a
                    ' scatter or stock panel with two or more dimensions is built as a
                    ' two-dimension chart.
                    If DimensionesActuales.Count > 1 Then
                        ConstruirGraficoDeDosDimensiones()
                    ElseIf PanelType.EsDeDispersion Then
                        ConstruirGraficoDispersion()
                    ElseIf PanelType.SuperType() = PanelSuperType.Sydadex_Operaciones Then
                        ConstruirGraficoStock()
                    Else
                        ConstruirGraficoDeNIndicadores()
                    End If
                    ActualizarCheckBoxEnLegenda()
                End If

            Catch ex As Exception
                ' Under test the exception propagates to the caller. Otherwise it is logged unless
                ' EntryAssembly.IsDevelopment is set, the message box is queued at Render
                ' priority, and the chart is cleared so no partial series remain.
                If IsUsedInTest Then
                    Throw ex
                Else
                    If Not EntryAssembly.IsDevelopment Then
                        ex.LogException()
                    End If
                    Dispatcher.BeginInvoke(Sub()
                                               UserInteraction.Box(ValmeZo.Language.Literals.ThereWasAnErrorUpdatingTheChartDevelopersAlreadyNotified, ex)
                                           End Sub, DispatcherPriority.Render)
                    LimpiarGrafico()
                End If
            Finally
                Diagram.Series.EndInit()
                grafico.EndInit()
                CompletarUltimosDetalles()
            End Try
        Else
            ' Picked up by OnLoaded, which performs the pending rebuild once the control is
            ' loaded.
            UpdateOnLoaded = True
        End If
    End Sub

    Private Sub Actualizar() Implements IPanelContentView.Actualizar
        ActualizarGrafico()
    End Sub

    Private Sub SetYAxisMinMax()
        If EsDiagramaXY() Then
            'Si los valores son nulos, vaciamos los rangos para que se recalculen los valores minimos y maximos
            'Si no, puede quedar un rango menor al que los datos pintados necesitarían
            If Not (MinValue.HasValue AndAlso MaxValue.HasValue) Then
                XYDiagram2D.ActualAxisY?.ActualWholeRange?.SetAuto()
            End If
            ' Runs even when both bounds are set; the null-conditional calls do nothing when the
            ' axis or its range does not exist yet.
            XYDiagram2D.ActualAxisY?.ActualWholeRange?.SetMinMaxValues(MinValue, MaxValue)
        End If
    End Sub


    ''' <summary>
    ''' Builds one bubble series. It needs at least one dimension and two indicators: the first
    ''' indicator gives X, the second gives Y, and the first dimension's value becomes each point's
    ''' ToolTipHint, which the legend and crosshair handlers show later.
    ''' </summary>
    Private Sub ConstruirGraficoDispersion()

        Dim dim0 As SydadexQueryColumn = DimensionesActuales.ElementAt(0)
        Dim ind0 As SydadexQueryColumn = IndicadoresActuales.ElementAt(0)
        Dim ind1 As SydadexQueryColumn = IndicadoresActuales.ElementAt(1)

        Dim serie As BubbleSeries2D = ChartFactory.CreateSeriesInstanceByPanelType(PanelType)
        Dim argumentoX As String = ind0.AliasInterno
        Dim argumentoY As String = ind1.AliasInterno
        Dim nombreSerie As String = dim0.AliasInterno
        Dim sizeMember As String = Nothing
        XYDiagram2D.EstablecerFormatoYTituloEjeX(ind0)
        XYDiagram2D.EstablecerFormatoYTituloEjeY(ind1)

        Dim maxSize As Double = 0
        Dim minSize As Double = 0
        Dim crosshairlabel As String = String.Empty
        Dim MaxValueSizeColumn As Integer
        Dim valueCount As Integer

        ' With three indicators the third supplies the bubble weight, while the size bounds come
        ' from the average of the first indicator and its digit count. Example: an average of
        ' 1234.5 gives CInt 1234 and 4 digits, so MaxSize = 1234.5 / 4 = 308.625 and MinSize =
        ' 1234.5 / 16 ≈ 77.16.
        If IndicadoresActuales.Count = 3 Then
            Dim ind2 As SydadexQueryColumn = IndicadoresActuales.ElementAt(2)
            sizeMember = ind2.AliasInterno
            Dim sizeColumnData As Double = DataTable.Avg(ind0.AliasInterno)
            MaxValueSizeColumn = CInt(sizeColumnData)
            valueCount = MaxValueSizeColumn.ToString.Count
            maxSize = sizeColumnData / (valueCount / 1.0)
            minSize = sizeColumnData / (4 * valueCount)
            crosshairlabel = $"{ind0.Alias} : {{A:{ind0.StringFormat}}} {vbNewLine}" &
                             $"{ind1.Alias} : {{V:{ind1.StringFormat}}} {vbNewLine}" &
                             $"{ind2.Alias} : {{W:{ind2.StringFormat}}}"
        Else
            ' With two indicators, the second serves as both the Y value and the bubble weight.
            sizeMember = ind1.AliasInterno
            If PanelType = PanelType.Supervision_Digital Then             'Hay Dos indicadores en el eje Z
                ' For this panel the X axis becomes the dimension, Y the first indicator and the
                ' weight the second, with fixed sizes 0.9 and 0.3, and the point text shows the
                ' argument.
                XYDiagram2D.EstablecerFormatoEjeX(dim0)
                XYDiagram2D.EstablecerTituloEjeX(Nothing)
                XYDiagram2D.EstablecerFormatoYTituloEjeY(ind0)
                argumentoX = dim0.AliasInterno
                argumentoY = ind0.AliasInterno
                serie.LegendTextPattern = "{A}"
                serie.Label.TextPattern = "{A}"

                maxSize = 0.9
                minSize = 0.3

                crosshairlabel = "{A} " & $"{vbNewLine}" &
                                 $"{ind0.Alias} : {{V:{ind0.StringFormat}}} {vbNewLine}" &
                                 $"{ind1.Alias} : {{W:{ind1.StringFormat}}}"
            Else
                ' This local shadows the MaxValue property inside this block. Example: a maximum
                ' of 350 gives "350" with 3 digits, so both sizes are 350 / 21 ≈ 16.67; a negative
                ' maximum also counts its minus sign as a digit.
                Dim MaxValue As Double = DataTable.MaxValue(ind0.AliasInterno)
                MaxValueSizeColumn = CInt(MaxValue)
                valueCount = MaxValueSizeColumn.ToString.Count
                maxSize = MaxValue / (valueCount * 7)
                minSize = maxSize
                crosshairlabel = $"{ind0.Alias} : {{A:{ind0.StringFormat}}} {vbNewLine}" &
                    $"{ind1.Alias} : {{V:{ind1.StringFormat}}}"
            End If

        End If
        ' Keeps sizes non-zero. Example: an average of 0 gives "0" with one digit, so 0 / 1 = 0,
        ' which is replaced by 1.
        If maxSize = 0 Then
            maxSize = 1
        End If
        If minSize = 0 Then
            minSize = 1
        End If
        serie.MaxSize = maxSize
        serie.MinSize = minSize
        serie.CrosshairLabelPattern = crosshairlabel
        serie.ArgumentDataMember = argumentoX
        For Each r As DataRow In RowsOrdenadas()
            ' Each point keeps its row as Tag. A null weight cell gives weight 0, and a null
            ' dimension cell gives the hint "NULL".
            Dim Point As SeriesPoint = NewSeriesPoint(r(argumentoX), r(argumentoY), r)
            Dim pesoActual As Double = 0

            If Not r.IsNull(sizeMember) Then
                pesoActual = CType(r.Item(sizeMember), Double)
            End If
            BubbleSeries2D.SetWeight(Point, pesoActual)
            If Not r.IsNull(nombreSerie) Then
                Point.ToolTipHint = r.Item(nombreSerie)
            Else
                Point.ToolTipHint = "NULL"
            End If
            serie.Points.Add(Point)
        Next
        Diagram.Series.Add(serie)

    End Sub

    ''' <summary>
    ''' Indicators are mapped by position: first to low, second to high, third to open, and fourth
    ''' to close. With exactly three, close reuses the open column. ElementAt(2) means at least
    ''' three indicators are required.
    ''' </summary>
    Private Sub ConstruirGraficoStock()
        Dim dim0 As SydadexQueryColumn = DimensionesActuales.ElementAt(0)
        Dim ind0 As SydadexQueryColumn = IndicadoresActuales.ElementAt(0)

        Dim serie As FinancialSeries2D = ChartFactory.CreateSeriesInstanceByPanelType(PanelType)
        Dim nombreSerie As String = dim0.AliasInterno
        Dim lowValueMember As String = ind0.AliasInterno
        Dim highValueMember As String = IndicadoresActuales.ElementAt(1).AliasInterno
        Dim openValueMember As String = IndicadoresActuales.ElementAt(2).AliasInterno
        Dim closeValueMember As String = Nothing

        If IndicadoresActuales.Count = 3 Then
            closeValueMember = openValueMember
        ElseIf IndicadoresActuales.Count = 4 Then
            closeValueMember = IndicadoresActuales.ElementAt(3).AliasInterno
        End If
        For Each r As DataRow In RowsOrdenadas()
            ' The argument is the first dimension's value and the plain value is NaN, because the
            ' four financial values are set separately. Each of those cells must convert with
            ' CDbl; a DBNull cell raises an exception, which ActualizarGrafico catches.
            Dim Punto As SeriesPoint = NewSeriesPoint(r(nombreSerie), Double.NaN, r)
            FinancialSeries2D.SetLowValue(Punto, CDbl(r.Item(lowValueMember)))
            FinancialSeries2D.SetHighValue(Punto, CDbl(r.Item(highValueMember)))
            FinancialSeries2D.SetOpenValue(Punto, CDbl(r.Item(openValueMember)))
            FinancialSeries2D.SetCloseValue(Punto, CDbl(r.Item(closeValueMember)))
            serie.Points.Add(Punto)
        Next
        ' CV is the close value, formatted with the first indicator's format.
        serie.Label.TextPattern = $"{{CV:{ind0.StringFormat}}}"
        XYDiagram2D.EstablecerFormatoYTituloEjeX(dim0)
        XYDiagram2D.EstablecerFormatoEjeY(ind0)
        Diagram.Series.Add(serie)
    End Sub

    ''' <summary>
    ''' Builds one series per distinct value of the series dimension, with X arguments from the
    ''' group dimension; only the first indicator is plotted. A swap exchanges the roles of the two
    ''' dimensions.
    ''' </summary>
    Private Sub ConstruirGraficoDeDosDimensiones()

        Dim dim0 As SydadexQueryColumn = DimensionesActuales.ElementAt(0)
        Dim dim1 As SydadexQueryColumn = DimensionesActuales.ElementAt(1)
        Dim ind As SydadexQueryColumn = IndicadoresActuales.ElementAt(0)

        'Las cabeceras de grupo (la señalizada por la primera dimensión) será la de las columnas (0)
        'Las series serán las señalizadas por la 2ª dimensión (las filas).
        If EsDiagramaXY() Then
            XYDiagram2D.EstablecerFormatoYTituloEjeY(ind)
            ' When swapped, the X axis takes the second dimension's format and title; the title is
            ' then cleared on the next line either way.
            XYDiagram2D.EstablecerFormatoYTituloEjeX(If(ArgumentosIntercambiados, dim1, dim0))
            XYDiagram2D.EstablecerTituloEjeX(Nothing)
        End If

        'Si se han intercambiado los argumentos, se cambia la definición de series y legends
        Dim groupDimAlias As String
        Dim serieDimAlias As String
        If ArgumentosIntercambiados Then
            groupDimAlias = dim1.AliasInterno
            serieDimAlias = dim0.AliasInterno
        Else
            groupDimAlias = dim0.AliasInterno
            serieDimAlias = dim1.AliasInterno
        End If


        Dim nombresSerie As New Dictionary(Of String, Series)()

        Dim toolTipFormat As String = $"{{S}} - {{A}} : {{V:{ind.StringFormat}}} ({{VP:##.##%}})"

        'Los indicadores que se pueden poner en el eje X
        Dim argumentoDeNumerosAlias As String = ind.AliasInterno
        'Se supone que hay un sólo indicador
        Dim indStringFormat = IndicadoresActuales.First.StringFormat
        Dim labelPattern As String = $"{{V:{indStringFormat}}}"
        Dim crosshairLabelPattern As String = $"{{S}} : {{V:{indStringFormat}}}"
        Dim argumentosDiferentesDeGroupDim As New List(Of Object)

        For Each r As DataRow In RowsOrdenadas()
            Dim argumentoDeGroup = r(groupDimAlias)
            Dim argumentoDeNumeros = r(argumentoDeNumerosAlias)
            '--- Próximo paso, averiguar el texto para la serie
            Dim nombreSerieActual = r(serieDimAlias)
            ' Null values of the series dimension are gathered into a single series named "NULL".
            Dim nombreSerieString = If(nombreSerieActual Is DBNull.Value, "NULL", nombreSerieActual.ToString)
            Dim serie As Series
            If nombresSerie.ContainsKey(nombreSerieString) Then
                serie = nombresSerie(nombreSerieString)
                ' For an existing series, the group value is passed to AddOrMoveAfter together
                ' with the argument of that series' last point, which builds one shared order of
                ' group values across all series.
                argumentosDiferentesDeGroupDim.AddOrMoveAfter(argumentoDeGroup, ChartFactory.CurrentArgument(serie.Points.Last))
            Else
                'Tenemos serie nueva
                'Creamos la serie usando la plantilla y la añadimos al grafico
                serie = ChartFactory.CreateSeriesInstanceByPanelType(PanelType)
                serie.DisplayName = nombreSerieString
                serie.ToolTipPointPattern = toolTipFormat
                If EsDiagramaXY() Then
                    serie.Label.TextPattern = labelPattern
                    DirectCast(serie, XYSeries2D).CrosshairLabelPattern = crosshairLabelPattern
                End If
                argumentosDiferentesDeGroupDim.AddIfNotExists(argumentoDeGroup)
                nombresSerie.Add(nombreSerieString, serie)
            End If

            'Añadimos un punto a la serie
            Dim punto As SeriesPoint = NewSeriesPoint(argumentoDeGroup, argumentoDeNumeros, r)
            serie.Points.Add(punto)
        Next
        '--- Validar y completar series
        '    Si tenemos "apellido + columnas de ventas" las series 2 y 3 se quedan sin registro en 2019
        '    El primer value lo asumimos también como columna.

        For Each serie As Series In nombresSerie.Values
            ' Fills gaps so every series has a point for each group. Example: groups [2018, 2019,
            ' 2020] and a series with only 2018 and 2020 gets a NaN point inserted at index 1 for
            ' 2019, with a Nothing tag so it maps to no row.
            If serie.Points.Count < argumentosDiferentesDeGroupDim.Count Then
                For i As Integer = 0 To argumentosDiferentesDeGroupDim.Count - 1
                    Dim grupo As Object = argumentosDiferentesDeGroupDim(i)
                    If Not serie.Points.Any(Function(point) PointArgumentIs(point, grupo)) Then
                        serie.Points.Insert(i, NewSeriesPoint(grupo, Double.NaN, Nothing))
                    End If
                Next
            End If
        Next
        Diagram.Series.AddRange(nombresSerie.IteratorValues(Of Series)())
    End Sub

    ''' <summary>
    ''' Builds one series per indicator over a single dimension, or one series per table column when
    ''' arguments are swapped.
    ''' </summary>
    Private Sub ConstruirGraficoDeNIndicadores()
        Dim headerNameFormat As String = "{0}"
        Dim crosshairLabelNameFormat As String = "{{S}} : {{V:{0}}}"

        'Caso específico para el embudo del Ayuntamiento. Se hace a la entrada, no dejándolo caer hasta ningún código

        If DimensionesActuales.Count = 0 AndAlso PanelType = PanelType.Cuadro_Mando_AreaEmbudo Then
            ' Funnel without dimensions: selection is turned off and ChartFactory fills the funnel
            ' straight from the table, so no row-tagged points are created here.
            grafico.SelectionMode = ElementSelectionMode.None
            Dim serie = ChartFactory.CreateSeriesInstanceByPanelType(PanelType)
            ChartFactory.PopulateFunnelWithoutDimensions(serie, DataTable)
            Diagram.Series.Add(serie)
            Exit Sub
        End If

        ' Single requires exactly one current dimension. Because ActualizarGrafico sends two or
        ' more elsewhere, zero dimensions on any other panel type throws here, and
        ' ActualizarGrafico's catch handles it.
        Dim [dim] As SydadexQueryColumn = DimensionesActuales.Single
        Dim naTooltipFormat As String = "{{S}} - {{A}} : {{V:{0}}} ({{VP:##.##%}})"
        Dim naCrosshairLabelNameFormat As String = "{0} - {{A}} : {{V}} ({{VP:##.##%}})"

        ' Splits the indicators into those not flagged for the secondary axis (primary) and those
        ' flagged for it.
        Dim CurvasPorDefectoEnSecondaryAxis = (From i In IndicadoresActuales Where
                                               Not i.ChartShowOnSecondaryAxis).ToList()
        Dim CurvasPermitidasEnSecondaryAxis = (From i In IndicadoresActuales Where
                                               i.ChartShowOnSecondaryAxis).ToList()

        'Todas las que queremos por defecto meter en el secondary axis, si no estan, no es anormal,
        'lo que hay que ver es que las que no son el default, estén (y establecerles el ejeSecundario)
        If CurvasPorDefectoEnSecondaryAxis.Count = 0 Then CurvasPorDefectoEnSecondaryAxis = CurvasPermitidasEnSecondaryAxis

        Dim SerieSecundaria As SecondaryAxisY2D

        If EsDiagramaXY() Then

            '--- Si hay curvas en el eje principal, la Ylabel será la de esas (Hay que permitir cambiar la Ylabel)
            '--- Si NO hay curvas en el eje primario, y solo en el eje secundario, la Ylabel será la de la primera secundaria
            '--- El eje Y secundario lo ponece donde el usuario quiere
            '--- La Yabel del secundario será siempre la de la primeraCurva (Porque por defecto solo se pasará una)

            If CurvasPorDefectoEnSecondaryAxis.Count = 1 Then
                ' One primary curve formats and titles the Y axis; several primary curves share
                ' the first one's format and leave the axis untitled.
                XYDiagram2D.EstablecerFormatoYTituloEjeY(CurvasPorDefectoEnSecondaryAxis.Single)
            Else
                XYDiagram2D.EstablecerFormatoEjeY(CurvasPorDefectoEnSecondaryAxis.First)
                XYDiagram2D.EstablecerTituloEjeY(Nothing)
            End If
            ' When swapped, the X axis formatting and title are cleared; otherwise the X axis
            ' takes the format of the effective first dimension and no title.
            If ArgumentosIntercambiados Then
                XYDiagram2D.EstablecerFormatoYTituloEjeX(Nothing)
            Else
                XYDiagram2D.EstablecerTituloEjeX(Nothing)
                XYDiagram2D.EstablecerFormatoEjeX(ColumnaEjeX())
            End If
            ' The reference check fails when the fallback above made both lists the same instance,
            ' so a secondary axis appears only when flagged and unflagged indicators are mixed.
            ' Example: Sales unflagged and Margin flagged give a primary axis titled by Sales and
            ' one secondary axis formatted and titled by Margin.
            If CurvasPermitidasEnSecondaryAxis.Count > 0 AndAlso CurvasPorDefectoEnSecondaryAxis IsNot CurvasPermitidasEnSecondaryAxis Then
                SerieSecundaria = CrearEjeYSecundario()
                If CurvasPermitidasEnSecondaryAxis.Count = 1 Then
                    SerieSecundaria.EstablecerFormatoEjeY(CurvasPermitidasEnSecondaryAxis.Single)
                    SerieSecundaria.EstablecerTituloEje(CurvasPermitidasEnSecondaryAxis.Single)
                Else
                    SerieSecundaria.EstablecerFormatoEjeY(CurvasPermitidasEnSecondaryAxis.First)
                End If
            End If
        End If

        ' With a single indicator the series is named after the dimension alias and the crosshair
        ' shows the argument. The doubled braces survive interpolation. Example: format N2 gives
        ' "{{S}} - {{A}} : {{V:N2}} ({{VP:##.##%}})", which String.Format later reduces to "{S} -
        ' {A} : {V:N2} ({VP:##.##%})".
        If IndicadoresActuales.Count = 1 Then
            headerNameFormat = [dim].Alias
            crosshairLabelNameFormat = "{{A}} : {{V:{0}}}"
            naTooltipFormat = "{{A}} : {{V:{0}}} ({{VP:##.##%}})"
            naCrosshairLabelNameFormat = $"{{{{S}}}} - {{{{A}}}} : {{{{V:{IndicadoresActuales.Single.StringFormat}}}}} ({{{{VP:##.##%}}}})"
        End If

        If Not ArgumentosIntercambiados Then
            Dim nombresSerie = New Dictionary(Of SydadexQueryColumn, Series)()
            'Creamos todas la series necesarias para el grafico
            For Each ind As SydadexQueryColumn In IndicadoresActuales
                Dim Serie As Series

                'El TooltipFormat, el Crosshairlabelformat, el labelpattensara será lo mismo para todas las series
                'Si es un XYSeries, tendrán que tener un crosshairlabelpattern
                If ind.ChartSerieType.EsDeEjes AndAlso PanelType.EsDeEjes Then
                    Serie = ChartFactory.CreateSeriesInstanceByPanelType(ind.ChartSerieType)
                Else
                    Serie = ChartFactory.CreateSeriesInstanceByPanelType(PanelType)
                End If
                Serie.DisplayName = String.Format(headerNameFormat, ind.Alias)
                Serie.ToolTipPointPattern = String.Format(naTooltipFormat, ind.StringFormat)
                nombresSerie.Add(ind, Serie)
                If EsDiagramaXY() Then
                    Serie.Label.TextPattern = $"{{V:{ind.StringFormat}}}"
                    ' Example: the format "{{S}} : {{V:{0}}}" with N0 becomes "{S} : {V:N0}".
                    DirectCast(Serie, XYSeries2D).CrosshairLabelPattern = String.Format(crosshairLabelNameFormat, ind.StringFormat)
                    ' Depends on the secondary axis having been created earlier in this same
                    ' build; LimpiarGrafico removed the axes of any previous build.
                    If SeDebeMeterEnEjeSecundario(ind) Then
                        MeterSerieEnEjeSecundario(Serie, ind)
                    End If
                End If
            Next

            'Usamos las filas para meter los puntos
            For Each r As DataRow In RowsOrdenadas()
                For Each item As KeyValuePair(Of SydadexQueryColumn, Series) In nombresSerie
                    Dim ind As SydadexQueryColumn = item.Key
                    Dim serie As Series = item.Value
                    Dim argument As Object = r([dim].AliasInterno)
                    ' A row whose argument already has a point in this series is merged through
                    ' ChartFactory.CombineValue instead of being added again, so each series keeps
                    ' at most one point per argument and SingleOrDefault never sees two matches.
                    Dim punto As SeriesPoint = serie.Points.SingleOrDefault(Function(p) ChartFactory.IsUsingArgument(p, argument))
                    If punto Is Nothing Then
                        serie.Points.Add(NewSeriesPoint(argument, r(ind.AliasInterno), r))
                    Else
                        ChartFactory.CombineValue(punto, EnsureNumber(r(ind.AliasInterno)))
                    End If
                Next
            Next

            Diagram.Series.AddRange(nombresSerie.IteratorValues(Of Series)())
            Exit Sub
        End If

        'Hay intercambio de argumentos
        grafico.SelectionMode = ElementSelectionMode.None

        'Creamos las series con la plantilla base y las metemos en un diccionario (porque a priori no sabemos las fechas)
        Dim nombresSerie2 As New Dictionary(Of DataColumn, Series)()
        For col As Integer = 1 To DataTable.Columns.Count - 1
            Dim dataCol As DataColumn = DataTable.Columns(col)
            Dim Serie As Series = ChartFactory.CreateSeriesInstanceByPanelType(PanelType)
            Serie.DisplayName = dataCol.ColumnName
            ' Example with the default format and a column named Total: "Total - {A} : {V}
            ' ({VP:##.##%})". The single-indicator format contains no {0}, so the column name is
            ' not inserted there.
            Serie.ToolTipPointPattern = String.Format(naCrosshairLabelNameFormat, Serie.DisplayName)
            nombresSerie2.Add(dataCol, Serie)
        Next

        For Each fila As DataRow In RowsOrdenadas()
            For Each KeyValue As KeyValuePair(Of DataColumn, Series) In nombresSerie2
                ' The value is read by DataColumn, and the argument is always this row's dimension
                ' value.
                KeyValue.Value.Points.Add(NewSeriesPoint(fila([dim].AliasInterno), fila(KeyValue.Key), fila))
            Next
        Next
        Diagram.Series.AddRange(nombresSerie2.IteratorValues(Of Series)())
    End Sub

    ''' <summary>
    ''' NaN marks a missing value; any other value must convert with CDbl.
    ''' </summary>
    Private Shared Function EnsureNumber(value As Object) As Double
        If TypeOf value Is DBNull Then
            Return Double.NaN
        Else
            Return CDbl(value)
        End If
    End Function

    ''' Creates a new series point with the given argument and value, adding the DataRow as a tag
    Private Shared Function NewSeriesPoint(argument As Object, value As Object, row As DataRow) As SeriesPoint
        ' The argument's runtime type decides the point kind: Date gives a date argument, numeric
        ' types give a Double, and anything else gives its ToString text. The row goes into Tag
        ' and is Nothing for filler points.
        Dim point As SeriesPoint
        Dim v As Double = EnsureNumber(value)
        If TypeOf argument Is Date Then
            point = New SeriesPoint(CType(argument, Date), v)
        ElseIf argument.GetType.IsNumericType Then
            point = New SeriesPoint(CDbl(argument), v)
        Else
            point = New SeriesPoint(argument.ToString, v)
        End If
        point.Tag = row
        Return point
    End Function

    ''' <summary>
    ''' Uses the same type split as NewSeriesPoint, so a group value matches the point built from
    ''' it. Under Option Compare Text the string branch is case-insensitive, so "north" and "North"
    ''' count as the same group.
    ''' </summary>
    Private Shared Function PointArgumentIs(point As SeriesPoint, argument As Object) As Boolean

        If TypeOf argument Is Date Then
            Return point.DateTimeArgument = argument
        ElseIf argument.GetType.IsNumericType Then
            Return point.NumericalArgument = argument
        Else
            Return point.ActualArgument = argument.ToString
        End If

    End Function

    Private Function CrearEjeYSecundario() As SecondaryAxisY2D
        Dim secAxis As New SecondaryAxisY2D
        ' The axis is appended to the diagram's collection; MeterSerieEnEjeSecundario always uses
        ' index 0, so series only ever go on the first secondary axis.
        XYDiagram2D.SecondaryAxesY.Add(secAxis)
        Return secAxis
    End Function

    Private Function SeDebeMeterEnEjeSecundario(col As SydadexQueryColumn)
        ' True only for flagged indicators when this build has created a secondary axis.
        Return col.ChartShowOnSecondaryAxis AndAlso XYDiagram2D.SecondaryAxesY.Count > 0
    End Function

    Private Sub MeterSerieEnEjeSecundario(serie As Series, col As SydadexQueryColumn)
        DevExpress.Xpf.Charts.XYDiagram2D.SetSeriesAxisY(serie, XYDiagram2D.SecondaryAxesY(0))
    End Sub

    Public Function EsDiagramaXY() As Boolean
        Return TypeOf Diagram Is XYDiagram2D
    End Function


    Private Function EsCustomBubbleChart()
        ' Three indicators or the Supervision_Analogica panel count as a custom bubble chart for
        ' legend and crosshair text.
        Return IndicadoresActuales.Count = 3 Or PanelType = PanelType.Supervision_Analogica
    End Function

    Public ReadOnly Property ArgumentosIntercambiados As Boolean
        Get
            ' The effective swap requires both that the panel type interprets the ArgumentsSwapped
            ' flag as a swap and that it permits swapping at all.
            Return PanelType.SentidoRealArgumentosIntercambiados(ArgumentsSwapped) AndAlso PanelType.PermiteIntercambiarArgumentos
        End Get
    End Property

    Private Function ShouldCustomLegend() As Boolean
        ' Analisis_2D panels customise point legends only for custom bubble charts; other panels
        ' do so only when swapped without exactly two dimensions.
        If PanelType.SuperType = PanelSuperType.Sydadex_Analisis_2D Then
            Return EsCustomBubbleChart()
        Else
            If Not EsGraficoDosDimensiones AndAlso ArgumentosIntercambiados Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Private Function ColumnaOrden() As SydadexQueryColumn
        ' The order column is chosen with the effective swap, so the same collection can name a
        ' different column once swapped.
        Return DirectCast(ColumnsSource, SydadexQueryColumnCollection).ColumnaOrden(ArgumentosIntercambiados)
    End Function

    Private Function RowsOrdenadas() As IEnumerable(Of DataRow)
        ' Returns the rows in plotting order; with no order columns and no X column it returns
        ' DataTable.DataRows unsorted.
        Dim ColumnasOrden As List(Of SydadexQueryColumn) = CType(ColumnsSource, SydadexQueryColumnCollection).ColumnasOrden().Cast(Of SydadexQueryColumn).ToList
        Dim ColumnaX As SydadexQueryColumn = ColumnaEjeX()
        Dim Dimensiones = CType(ColumnsSource, SydadexQueryColumnCollection).Dimensiones
        Dim Rows As IEnumerable(Of DataRow) = DataTable.DataRows

        'Asegurarse que nunca hay vacío
        If ColumnasOrden.Count = 0 AndAlso ColumnaX IsNot Nothing Then
            ColumnasOrden = {ColumnaX}.ToList()
        End If

        Dim colPrincipal As SydadexQueryColumn = ColumnasOrden.FirstOrDefault()
        ' With several dimensions and an indicator as the main sort key, rows are grouped by the X
        ' column and groups are ranked by the sum of that indicator (CInt per cell, nulls
        ' skipped). Example: North rows 5 and 7 (sum 12) and South row 3 (sum 3) order as South 3,
        ' North 5, North 7.
        If Dimensiones.Count > 1 AndAlso colPrincipal IsNot Nothing AndAlso colPrincipal.EsIndicador Then
            Dim columnaSecundariaDeDimAlias As String = ColumnaX.AliasInterno
            Dim columnaPrincipalDeDimAlias As String = colPrincipal.AliasInterno
            Dim groups = (From r In DataTable.Rows Select CType(r, DataRow)).
                         GroupBy(Function(r) r(columnaSecundariaDeDimAlias), Function(r) r,
                         Function(Key, c) New With {.Key = Key, .Group = c}).Select(Function(g) New With {
                             .Key = g.Key,
                             .Suma = (From row In g.Group
                                      Let value = row(columnaPrincipalDeDimAlias)
                                      Where value IsNot DBNull.Value
                                      Select value).Sum(Function(v) CInt(v)),
                             .Largo = g.Group.Count})
            Dim OrdenElems = (From g In groups
                              Order By g.Suma
                              Select g.Key).ToList

            Dim idxOrderedRows = From r In (From r In DataTable.Rows Select CType(r, DataRow))
                                 Let argumento = r(columnaSecundariaDeDimAlias)
                                 Let orderValue = If(r(columnaPrincipalDeDimAlias) Is DBNull.Value, Nothing, r(columnaPrincipalDeDimAlias))
                                 Order By OrdenElems.IndexOf(argumento), orderValue
                                 Select r
            Rows = idxOrderedRows
            ' Descending reverses the whole sequence, groups included: North 7, North 5, South 3.
            If colPrincipal.ModoOrden = OrderMode.Descending Then
                Rows = Rows.Reverse
            End If
        ElseIf ColumnasOrden.Count > 0 Then
            ' The first order column is the primary key and each later one becomes a ThenBy
            ' tie-breaker. Example: Region then Year sorts by Region and then by Year within each
            ' region.
            Dim roc As New OrderRowsByColumnSelector(ColumnasOrden.First)
            Dim orderedRows = roc.Sort(Rows)

            For col = 1 To ColumnasOrden.Count - 1
                roc = New OrderRowsByColumnSelector(ColumnasOrden.ElementAt(col))
                orderedRows = roc.Sort(orderedRows)
            Next
            Rows = orderedRows
        End If
        Return Rows
    End Function

    Private Function ColumnaEjeX() As SydadexQueryColumn
        ' Uses the effective swap, so once swapped the X axis comes from the other dimension.
        Return DirectCast(ColumnsSource, SydadexQueryColumnCollection).ColumnaPrimeraDimensionEfectiva(ArgumentosIntercambiados)
    End Function

    ''' <summary>
    ''' Captures one column's sort settings so Sort can start an ordering or extend an existing one.
    ''' </summary>
    Private Class OrderRowsByColumnSelector
        Private ReadOnly Field As String
        Private ReadOnly UseValueList As Boolean
        Private ReadOnly IsDescending As Boolean
        Private ReadOnly ValueList As List(Of Object)
        Public Sub New(col As SydadexQueryColumn)
            Field = col.AliasInterno
            UseValueList = col.TieneListaValores
            IsDescending = col.ModoOrden = OrderMode.Descending
            ValueList = col.ListOfValues
        End Sub

        Public Function Sort(rows As IEnumerable(Of DataRow)) As IOrderedEnumerable(Of DataRow)
            If IsDescending Then Return rows.OrderByDescending(AddressOf RowsOrderValueSelector)
            Return rows.OrderBy(AddressOf RowsOrderValueSelector)
        End Function

        Public Function Sort(rows As IOrderedEnumerable(Of DataRow)) As IOrderedEnumerable(Of DataRow)
            If IsDescending Then Return rows.ThenByDescending(AddressOf RowsOrderValueSelector)
            Return rows.ThenBy(AddressOf RowsOrderValueSelector)
        End Function

        ''' <summary>
        ''' DBNull becomes Nothing. With a value list, the key is the value's position in that list.
        ''' Example: the list {Low, Mid, High} ranks High as 2; values missing from the list get -1
        ''' and so come first in ascending order.
        ''' </summary>
        Private Function RowsOrderValueSelector(row As DataRow) As Object
            Dim value = row(Field)
            If value Is DBNull.Value Then
                value = Nothing
            End If
            If UseValueList Then
                Return ValueList.IndexOf(value)
            Else
                Return value
            End If
        End Function
    End Class

    ''' <summary>
    ''' The chart orders points by argument for numeric and date scales, which discards the row
    ''' order. This switches the series to qualitative through ChartFactory.SetQualitative, or
    ''' reverses the X axis, so the sort the user chose still shows.
    ''' </summary>
    Private Sub AplicarCorreccionesDeOrden()
        '--- Pintar la serie en el orden en que contiene las filas ordenadas no sirve, porque se pintan por valor de X
        '--- El grafico ordena los puntos de las series según su valor de Argumento
        Dim serie As Series = Diagram.Series.FirstOrDefault
        If EsDiagramaXY() AndAlso serie IsNot Nothing AndAlso (serie.ActualArgumentScaleType = ScaleType.DateTime Or serie.ActualArgumentScaleType = ScaleType.Numerical) Then
            Dim ColumnaPrincipal As SydadexQueryColumn = ColumnaOrden()
            Dim PrimerPunto = serie.Points?.FirstOrDefault
            Dim PrimerArgumento = If(PrimerPunto IsNot Nothing, ChartFactory.CurrentArgument(PrimerPunto), Nothing)
            Dim TipoArgumentoDeFecha = TypeOf PrimerArgumento Is Date Or TypeOf PrimerArgumento Is Date
            Dim MiraPorFecha = Function() As Boolean
                                   If TipoArgumentoDeFecha Then
                                       Return serie.Points.Any(Function(p) p.DateTimeArgument.IsDateWithTime)
                                   End If
                                   Return False
                               End Function
            Dim TipoArgumentoDeNumero = PrimerArgumento IsNot Nothing AndAlso PrimerArgumento.GetType.IsNumericType

            Dim CrosshairLabelPattern = XYDiagram2D()?.ActualAxisX?.Label?.TextPattern
            ' Keeps only the format part of the X label pattern. Example: "{V:dd/MM/yyyy}" splits
            ' to "dd/MM/yyyy}" and is trimmed to "dd/MM/yyyy".
            If CrosshairLabelPattern.IsNotNullOrEmpty AndAlso CrosshairLabelPattern.Contains(":") Then CrosshairLabelPattern = CrosshairLabelPattern.Split(":").Last.TrimEnd("}"c)

            If PanelType = PanelType.Supervision_Analogica Then
                ' Series go qualitative when the hints are dates with time that all fall on one
                ' day; the axis is reversed when the main sort column is the argument column and
                ' sorts descending.
                If serie.Points.Any(Function(p) TypeOf p.ToolTipHint Is Date AndAlso CDate(p.ToolTipHint).IsDateWithTime) AndAlso
                        (From p In serie.Points Let d = CDate(p.ToolTipHint) Select d.Date).Distinct.Count() <= 1 Then
                    Diagram.Series.ToList.ForEach(Sub(s) ChartFactory.SetQualitative(s, CrosshairLabelPattern))
                End If
                If ColumnaPrincipal IsNot Nothing AndAlso ColumnaPrincipal.AliasInterno = serie.ArgumentDataMember Then
                    If (ColumnaPrincipal.ModoOrden = OrderMode.Descending) Then XYDiagram2D.ActualAxisX.Reverse = True
                End If

            ElseIf (Not TipoArgumentoDeFecha And Not TipoArgumentoDeNumero) OrElse MiraPorFecha() Then
                ' Text arguments, or dates that carry a time part, are plotted as categories in
                ' row order.
                Diagram.Series.ToList.ForEach(Sub(s) ChartFactory.SetQualitative(s, CrosshairLabelPattern))
            Else
                'Primero vemos si es puntual.
                If ColumnaPrincipal IsNot Nothing Then
                    If ColumnaPrincipal.EsIndicador Then
                        ' Sorting by an indicator needs category arguments to keep the row order;
                        ' only date arguments get the label pattern.
                        Diagram.Series.ToList.ForEach(Sub(s) ChartFactory.SetQualitative(s, If(TipoArgumentoDeFecha, CrosshairLabelPattern, Nothing)))
                    Else
                        ' Sorting by a dimension already matches the argument order, so a
                        ' descending sort is shown by reversing the axis.
                        If (ColumnaPrincipal.ModoOrden = OrderMode.Descending) Then XYDiagram2D.ActualAxisX.Reverse = True
                        Return
                    End If
                End If
            End If

        End If
    End Sub

    Private Function SeriesSinEjes() As IEnumerable(Of Series)
        ' Series that are not XYSeries, such as pie or funnel series, have no axes.
        Return (From s In Diagram.Series Where TryCast(s, XYSeries) Is Nothing)
    End Function

    'Esto no se debería tener que hacer pero, suponemos que los diagramas de tarta se gestionan de forma diferente
    Private Function SeriePlantillaEsSinEjes() As Boolean
        Dim t As Type = ChartFactory.TipoGraficoDevExpress(PanelType)
        ' This is an exact type comparison, so subclasses of these two types do not match.
        Return t Is GetType(PieSeries2D) Or t Is GetType(FunnelSeries2D)
    End Function


    ''' <summary>
    ''' Runs after every rebuild from the Finally block. Any exception is swallowed here, so a
    ''' failure leaves the series as they were built.
    ''' </summary>
    Private Sub CompletarUltimosDetalles()
        Try
            If Diagram.Series.Count > 0 Then
                AplicarCorreccionesDeOrden()
                If SeriesSinEjes.Count > 1 AndAlso SeriePlantillaEsSinEjes() Then
                    If Not ChartFactory.TipoGraficoDevExpress(PanelType) Is GetType(NestedDonutSeries2D) Then
                        EstablecerTitulosEnGraficosTarta()
                    End If
                    GuardarPaletaColoresParaGraficosTarta()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CustomizarLeyendaDePunto(e As CustomDrawSeriesPointEventArgs)
        If PanelType.SuperType = PanelSuperType.Sydadex_Analisis_2D Then
            ' For bubble charts both the legend and the label show the ToolTipHint set in
            ' ConstruirGraficoDispersion (the dimension value or "NULL").
            Dim bs = DirectCast(e.Series, BubbleSeries2D)
            e.LegendText = CType(e.SeriesPoint.ToolTipHint, String)
            e.LabelText = e.LegendText
        Else
            ' Only points whose argument equals a current indicator's internal alias get a label
            ' formatted with that indicator's format.
            Dim ind As SydadexQueryColumn = IndicadoresActuales.SingleOrDefault(Function(col) col.AliasInterno.Equals(e.SeriesPoint.Argument))
            If ind IsNot Nothing Then
                Dim formatstring = $"{{0:{ind.StringFormat}}}"
                e.LabelText = String.Format(formatstring, e.SeriesPoint.Value)
            End If
        End If
    End Sub

#Region "Handlers del diagrama"

    ''' <summary>
    ''' Raised for each point as it is drawn; it is ignored while LimpiarGrafico is emptying the
    ''' diagram, and any exception is swallowed so drawing continues.
    ''' </summary>
    Private Sub grafico_CustomDrawSeriesPoint(sender As Object, e As CustomDrawSeriesPointEventArgs)
        Try
            'Este metodo es para cambiar la Label del punto según el formato dado
            If Not EstaVaciando AndAlso PanelType.EsGrafico Then
                If ShouldCustomLegend() Then
                    CustomizarLeyendaDePunto(e)
                End If
                ' Several pie or funnel series share colours per argument through
                ' ColoresParaSeries.
                If SeriePlantillaEsSinEjes() AndAlso Diagram.Series.Count > 1 Then
                    EstablecerColoresParaGraficosTarta(e)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grafico_CustomDrawCrosshair(sender As Object, e As CustomDrawCrosshairEventArgs)
        Try
            ' Only a single crosshair group is customised; other cases keep the default text.
            If e.CrosshairElementGroups.Count <> 1 Then
                Return
            End If

            If PanelType.SuperType = PanelSuperType.Sydadex_Analisis_2D Then
                Dim crosshairElement = (e.CrosshairElementGroups.Single.CrosshairElements.Single)
                If EsCustomBubbleChart() AndAlso Not String.IsNullOrEmpty(CStr(crosshairElement.SeriesPoint.ToolTipHint)) Then
                    ' Prepends the point's dimension hint as the first line of the crosshair
                    ' label.
                    crosshairElement.LabelElement.Text = crosshairElement.SeriesPoint.ToolTipHint & vbNewLine & crosshairElement.LabelElement.Text
                End If
            Else
                If ArgumentosIntercambiados AndAlso EsDiagramaXY() AndAlso DimensionesActuales.Count = 1 Then
                    ' In the swapped one-dimension case the crosshair header is matched against
                    ' indicator aliases, and the series patterns are rewritten with that
                    ' indicator's format; with no match, the event is marked Handled.
                    Dim ind As SydadexQueryColumn = IndicadoresActuales.SingleOrDefault(Function(col) col.AliasInterno.Equals(e.CrosshairElementGroups.Single.HeaderElement.Text))
                    If ind IsNot Nothing Then
                        For Each CrosshairElement In e.CrosshairElementGroups.Single.CrosshairElements
                            CType(CrosshairElement.Series, XYSeries2D).CrosshairLabelPattern = $"{{S}} : {{V:{ind.StringFormat}}}"
                        Next
                    Else
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    'Esto para gráficos de tarta que se ven varios a la vez, es decir, diagramas de nested donuts
    'hindica que colores ha de pintar el punto pasado en el evento
    Private ColoresParaSeries As New Dictionary(Of Object, Color)

    ''' <summary>
    ''' Gives each argument the colour stored by GuardarPaletaColoresParaGraficosTarta. Only the
    ''' point kept in LegendPointsToShow for each argument keeps its legend text, so each argument
    ''' appears once in the legend.
    ''' </summary>
    Private Sub EstablecerColoresParaGraficosTarta(e As CustomDrawSeriesPointEventArgs)
        Dim p = e.SeriesPoint.Argument
        If (ColoresParaSeries.ContainsKey(p)) Then
            e.DrawOptions.Color = ColoresParaSeries.Item(p)
        End If
        'Esto es gestionable si se genera HTML, por ahora escondemos las leyendas repetidas
        If Not (LegendPointsToShow Is Nothing) AndAlso LegendPointsToShow.FirstOrDefault(Function(sp) ReferenceEquals(sp, e.SeriesPoint)) Is Nothing Then
            e.LegendText = String.Empty
        End If
    End Sub

    Private Sub GuardarPaletaColoresParaGraficosTarta()

        Dim Points = Diagram.Series.SelectMany(Function(s) s.Points.Cast(Of SeriesPoint))
        ' Distinct arguments across all series, sorted, with colour i taken from Palette(i).
        ' Example: two donuts that both hold A and B give A the first colour and B the second, and
        ' the legend keeps the first A point and the first B point.
        Dim argumentosxserie = Points.OrderBy(Function(p) p.Argument).Select(Function(p) p.Argument).Distinct.ToList

        ColoresParaSeries.Clear()
        For i As Integer = 0 To argumentosxserie.Count - 1
            ColoresParaSeries.Add(argumentosxserie(i), Palette(i))
        Next
        ' Stores, for each argument, the first point carrying it; these are the points whose
        ' legend text EstablecerColoresParaGraficosTarta keeps.
        LegendPointsToShow = (From arg In argumentosxserie Select Points.First(Function(p) p.Argument = arg)).ToList
    End Sub

    Private Sub EstablecerTitulosEnGraficosTarta()
        ' Each series is handled as Object, so Titles and DisplayName are resolved at run time;
        ' any existing titles are replaced by one centred title showing the series name at the
        ' bottom.
        For Each serie As Object In SeriesSinEjes()
            serie.Titles.Clear()
            serie.Titles.Add(New Title() With {.Content = serie.DisplayName, .Dock = Dock.Bottom, .HorizontalAlignment = HorizontalAlignment.Center, .FontSize = 12, .VerticalAlignment = VerticalAlignment.Center})
        Next
    End Sub

#End Region


End Class
End Namespace
