' Holds the settings and runtime state of one report panel, which can be a table, pivot table,
' chart, gauge, map, date selector, scheduler or data-input grid. It owns a Query and builds that
' query's final text by adding report filters, predicates propagated from other panels on the same
' sheet, and the row selections of those panels. It runs the text through the catalog, in the
' foreground or in a background task, and keeps the resulting DataTable. Estado compares the
' latest LogQuery with the current text to decide whether the data is still valid. Most actions
' are routed to ParentReport.ExecutePendingPanels, and only after the panel is initialized through
' Initialize or the constructor that takes a sheet. The nested PanelDebug wraps a live panel and
' reads its settings on demand.
Imports Sydadex.Sql
Imports ValmeZo.Language
Imports Sydadex.Sql.Utils

''' <summary>
''' Most settings are plain backing fields with defaults set inline. TableOptions and ChartOptions
''' are created on first read, so reading them has a side effect. Derived values such as Estado,
''' RenreVo and the warning texts are recomputed from the query, the log and the sibling panels each
''' time they are read.
''' </summary>
Public Class DataPanel
    Implements IPanel

#Region "Debug"
    ''' <summary>
    ''' Proporciona acceso a alguna infromación del Panel en modo DEBUG desde fuera del assembly
    ''' </summary>
    <SDL("PANEL DEBUG"), SerializationPriority(SerializationPriorities.VeryHigh)>
    Public Interface IPanel_Debug
        ''' <summary>
        ''' Each member is implemented by PanelDebug by reading the wrapped panel at call time. The
        ''' values are live, so two reads can differ if the panel changes in between.
        ''' </summary>
        ReadOnly Property Estado As PanelState
        ReadOnly Property Name As String
        ReadOnly Property Query1 As IQuery
        ReadOnly Property Type As PanelType
        ReadOnly Property LockQuery As Boolean
        ReadOnly Property ShowFilters As Boolean
        ReadOnly Property AllowMoveColumns As Boolean
        ReadOnly Property IsSelectionRequired As Boolean
        ReadOnly Property GridFormat As String
        ReadOnly Property DynamicGridFormat As String

        ReadOnly Property AllowPropagateFilters As Boolean

        'Tabla
        ReadOnly Property AllowSorting As Boolean
        ReadOnly Property AllowFilterResult As Boolean
        ReadOnly Property TableCellMerge As Boolean
        ReadOnly Property ShowVerticalLines As Boolean
        ReadOnly Property ShowHoritzontalLines As Boolean
        ReadOnly Property ShowZebraStripes As Boolean
        ReadOnly Property ShowGroupbox As Boolean
        ReadOnly Property ShowHeaders As Boolean
        ReadOnly Property ShowRowHeaders As Boolean
        ReadOnly Property AdjustWidth As Boolean
        ReadOnly Property ShowSearchPanel As Boolean

        'Grafico
        ReadOnly Property AllowHorizontalNavigation As Boolean
        ReadOnly Property AllowVerticalNavigation As Boolean
        ReadOnly Property ArgumentsSwapped As Boolean
        ReadOnly Property ShowLabels As Boolean
        ReadOnly Property ShowLegend As Boolean
        ReadOnly Property AnimateChart As Boolean
        ReadOnly Property ShowMarkers As Boolean
        ReadOnly Property ShowCrosshairLines As Boolean
        ReadOnly Property ChartPalete As ChartPalette
        ReadOnly Property AlwaysShowZero As Boolean

        'Gauge
        ReadOnly Property GaugeMaxValue As Double
        ReadOnly Property GaugeMinValue As Double
        ReadOnly Property GaugeStyleType As GaugeStyleTypes
        ReadOnly Property GaugeFlipColors As Boolean

        'Maps
        ReadOnly Property MapShowScale As Boolean
        ReadOnly Property MapShowNavigationControls As Boolean
        ReadOnly Property MapShowCoordinates As Boolean
        ReadOnly Property MapShapeMaxValue As Double?
        ReadOnly Property MapShapeMinValue As Double?
        ReadOnly Property MapShapeNumSteps As Integer
        ReadOnly Property MapShapeNumColors As Integer

        'Range
        ReadOnly Property RangeChartType As RangeChartType

        'DataInput
        ReadOnly Property DataInputAllowInsert As Boolean
        ReadOnly Property DataInputAllowDelete As Boolean
        ReadOnly Property DataInputBussinessActionForRows As String
        ReadOnly Property DataInputBussinessActionAtBeginning As String
        ReadOnly Property DataInputBussinessActionAtEnd As String



        ''' <summary>
        ''' These diagnostic members differ from the plain settings above them: they are computed
        ''' from the last execution log, the query columns and the sheet or report the panel belongs
        ''' to.
        ''' </summary>
        ReadOnly Property TextoError As String
        ReadOnly Property TextoAdvertencia As String
        ReadOnly Property TextoErrorTablas As String
        ReadOnly Property TieneErrorOAdvertencia As Boolean
        ReadOnly Property ConsultaBienDefinida As Boolean
        ReadOnly Property TieneSheet As Boolean
        ReadOnly Property SheetEsVisible As Boolean
        ReadOnly Property TieneReport As Boolean
        ''' <summary>
        ''' Yields a new debug wrapper for every panel whose selection currently filters the wrapped
        ''' panel. Evaluating it needs the panel to belong to a report.
        ''' </summary>
        ReadOnly Property PanelesDeLosQueDepende As IEnumerable(Of IPanel_Debug)
        ReadOnly Property AditionalFilters As List(Of String)
        ReadOnly Property RenreVo As String
        ReadOnly Property RenreVoSinGuids As String

        ReadOnly Property TieneSeleccion As Boolean
        ReadOnly Property ValoresSeleccionados As IEnumerable(Of Object)
        ReadOnly Property TimestampSeleccion As Date
        ReadOnly Property Caducado As Boolean

        ReadOnly Property TieneQueEjecutarse As Boolean
        ReadOnly Property ImpideEjecuionEnPanelesDependientes As Boolean

        ReadOnly Property PuedeEjecutar As Boolean
    End Interface
    ''' <summary>
    ''' A read-only adapter over one DataPanel. Almost every member forwards to the panel property
    ''' of the same meaning, so it holds no state of its own besides the panel reference.
    ''' </summary>
    Public Class PanelDebug
        Implements IPanel_Debug

        ''' <summary>
        ''' Assigned only in the constructor and dereferenced by every getter without a null check,
        ''' so a wrapper built over Nothing throws on first use.
        ''' </summary>
        Private ReadOnly Panel As DataPanel
        Public ReadOnly Property Estado As PanelState Implements IPanel_Debug.Estado
            Get
                ' Reading Estado through the wrapper is not passive, because the panel's getter
                ' can store a new state and raise EstadoCambiado.
                Return Me.Panel.Estado
            End Get
        End Property

        Public ReadOnly Property TextoError As String Implements IPanel_Debug.TextoError
            Get
                Return Me.Panel.TextoError
            End Get
        End Property
        Public ReadOnly Property TextoAdvertencia As String Implements IPanel_Debug.TextoAdvertencia
            Get
                Return Me.Panel.TextoAdvertencia
            End Get
        End Property
        Public ReadOnly Property TextoErrorTablas As String Implements IPanel_Debug.TextoErrorTablas
            Get
                ' Recomputed from the current column collection on each read. For any panel type
                ' other than PivotTable the result is Nothing.
                Return DataPanel.TablesVerifications(Me.Panel.Consulta.Columns, Me.Panel.Type)
            End Get
        End Property
        Public ReadOnly Property TieneErrorOAdvertencia As Boolean Implements IPanel_Debug.TieneErrorOAdvertencia
            Get
                Return Me.Panel.TieneErrorOAdvertencia
            End Get
        End Property
        Public ReadOnly Property ConsultaBienDefinida As Boolean Implements IPanel_Debug.ConsultaBienDefinida
            Get
                Return Me.Panel.ConsultaBienDefinida
            End Get
        End Property
        Public ReadOnly Property TieneSheet As Boolean Implements IPanel_Debug.TieneSheet
            Get
                Return Me.Panel.Sheet IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property SheetEsVisible As Boolean Implements IPanel_Debug.SheetEsVisible
            Get
                ' AndAlso stops the evaluation when there is no sheet, so EsVisible is only read
                ' on an existing sheet.
                Return Me.TieneSheet AndAlso Me.Panel.Sheet.EsVisible
            End Get
        End Property

        Public ReadOnly Property TieneReport As Boolean Implements IPanel_Debug.TieneReport
            Get
                Return Me.Panel.ParentReport IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property PanelesDeLosQueDepende As IEnumerable(Of IPanel_Debug) Implements IPanel_Debug.PanelesDeLosQueDepende
            Get
                ' The projection is lazy. Each enumeration walks the report's panels again and
                ' creates fresh wrappers, so wrapper identity is not stable between reads.
                Return Me.Panel.PanelsThatSelectionAffectMe.Select(Function(p) New PanelDebug(p))
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IPanel_Debug.Name
            Get
                Return Me.Panel.Name
            End Get
        End Property

        Public ReadOnly Property Query1 As IQuery Implements IPanel_Debug.Query1
            Get
                Return Me.Panel.Consulta
            End Get
        End Property

        Public ReadOnly Property Type As PanelType Implements IPanel_Debug.Type
            Get
                Return Me.Panel.Type
            End Get
        End Property
        Public ReadOnly Property LockQuery As Boolean Implements IPanel_Debug.LockQuery
            Get
                Return Me.Panel.LockQuery
            End Get
        End Property
        Public ReadOnly Property ShowFilters As Boolean Implements IPanel_Debug.ShowFilters
            Get
                Return Me.Panel.ShowFilters
            End Get
        End Property

        Public ReadOnly Property AllowMoveColumns As Boolean Implements IPanel_Debug.AllowMoveColumns
            Get
                Return Me.Panel.AllowMoveColumns
            End Get
        End Property

        Public ReadOnly Property IsSelectionRequired As Boolean Implements IPanel_Debug.IsSelectionRequired
            Get
                Return Me.Panel.IsSelectionRequired
            End Get
        End Property

        Public ReadOnly Property GridFormat As String Implements IPanel_Debug.GridFormat
            Get
                Return Me.Panel.GridFormat
            End Get
        End Property

        Public ReadOnly Property DynamicGridFormat As String Implements IPanel_Debug.DynamicGridFormat
            Get
                Return Me.Panel.DynamicGridFormat
            End Get
        End Property

        Public ReadOnly Property AllowSorting As Boolean Implements IPanel_Debug.AllowSorting
            Get
                ' Going through TableOptions creates a default TableOptions on the panel if none
                ' was set, so this debug read can change the panel's stored state.
                Return Me.Panel.TableOptions.Appearance.AllowSorting
            End Get
        End Property

        Public ReadOnly Property AllowFilterResult As Boolean Implements IPanel_Debug.AllowFilterResult
            Get
                Return Me.Panel.TableOptions.SearchOptions.AllowColumnFiltering
            End Get
        End Property

        Public ReadOnly Property TableCellMerge As Boolean Implements IPanel_Debug.TableCellMerge
            Get
                Return Me.Panel.TableCellMerge
            End Get
        End Property

        Public ReadOnly Property ShowVerticalLines As Boolean Implements IPanel_Debug.ShowVerticalLines
            Get
                Return Me.Panel.TableOptions.Appearance.ShowColumnLines
            End Get
        End Property

        Public ReadOnly Property ShowHoritzontalLines As Boolean Implements IPanel_Debug.ShowHoritzontalLines
            Get
                Return Me.Panel.TableOptions.Appearance.ShowRowLines
            End Get
        End Property

        Public ReadOnly Property ShowZebraStripes As Boolean Implements IPanel_Debug.ShowZebraStripes
            Get
                Return Me.Panel.TableOptions.Appearance.AlternateRowBackground
            End Get
        End Property
        Public ReadOnly Property ShowGroupbox As Boolean Implements IPanel_Debug.ShowGroupbox
            Get
                Return Me.Panel.ShowGroupbox
            End Get
        End Property

        Public ReadOnly Property ShowHeaders As Boolean Implements IPanel_Debug.ShowHeaders
            Get
                Return Me.Panel.ShowHeaders
            End Get
        End Property

        Public ReadOnly Property ShowRowHeaders As Boolean Implements IPanel_Debug.ShowRowHeaders
            Get
                Return Me.Panel.ShowRowHeaders
            End Get
        End Property

        Public ReadOnly Property AdjustWidth As Boolean Implements IPanel_Debug.AdjustWidth
            Get
                Return Me.Panel.TableOptions.Appearance.ColumnAutoWidth
            End Get
        End Property

        Public ReadOnly Property ShowSearchPanel As Boolean Implements IPanel_Debug.ShowSearchPanel
            Get
                Return Me.Panel.TableOptions.SearchOptions.SearchPanelVisible
            End Get
        End Property

        Public ReadOnly Property AllowHorizontalNavigation As Boolean Implements IPanel_Debug.AllowHorizontalNavigation
            Get
                ' ChartOptions is created with defaults on first access, just as TableOptions is
                ' for the table getters above.
                Return Me.Panel.ChartOptions.Appearance.AllowHorizontalNavigation
            End Get
        End Property

        Public ReadOnly Property AllowVerticalNavigation As Boolean Implements IPanel_Debug.AllowVerticalNavigation
            Get
                Return Me.Panel.ChartOptions.Appearance.AllowVerticalNavigation
            End Get
        End Property

        Public ReadOnly Property ArgumentsSwapped As Boolean Implements IPanel_Debug.ArgumentsSwapped
            Get
                Return Me.Panel.ArgumentsSwapped
            End Get
        End Property

        Public ReadOnly Property ShowLabels As Boolean Implements IPanel_Debug.ShowLabels
            Get
                Return Me.Panel.ChartOptions.Appearance.ShowLabels
            End Get
        End Property

        Public ReadOnly Property ShowLegend As Boolean Implements IPanel_Debug.ShowLegend
            Get
                Return Me.Panel?.ChartOptions.Legend.Visible
            End Get
        End Property

        Public ReadOnly Property AnimateChart As Boolean Implements IPanel_Debug.AnimateChart
            Get
                ' AnimateChart is stored in a form that ByDefaultFalse reduces to the Boolean this
                ' interface returns.
                Return Me.Panel.ChartOptions.Appearance.AnimateChart.ByDefaultFalse
            End Get
        End Property
        Public ReadOnly Property ShowMarkers As Boolean Implements IPanel_Debug.ShowMarkers
            Get
                Return Me.Panel.ChartOptions.Appearance.ShowMarkers
            End Get
        End Property

        Public ReadOnly Property ShowCrosshairLines As Boolean Implements IPanel_Debug.ShowCrosshairLines
            Get
                Return Me.Panel.ChartOptions.Appearance.ShowCrosshairLines
            End Get
        End Property

        Public ReadOnly Property ChartPalete As ChartPalette Implements IPanel_Debug.ChartPalete
            Get
                Return Me.Panel.ChartOptions.Appearance.Palette
            End Get
        End Property

        Public ReadOnly Property AlwaysShowZero As Boolean Implements IPanel_Debug.AlwaysShowZero
            Get
                ' Collects the primary and secondary measure axes and drops the ones that are
                ' Nothing. The result is True only if every remaining axis resolves BeginAtZero to
                ' True. For example, a primary axis with BeginAtZero false and no secondary axis
                ' gives False, and with no axes at all the result is True.
                Dim todosLosEjes = {Me.Panel.ChartOptions.MeasureAxis, Me.Panel.ChartOptions.SecondaryMeasureAxis}.SkipNulls()
                If Not todosLosEjes.IsNullOrEmpty Then
                    Return todosLosEjes.All(Function(opt) opt.BeginAtZero.ByDefaultTrue)
                Else
                    Return True
                End If
            End Get
        End Property

        Public ReadOnly Property GaugeMaxValue As Double Implements IPanel_Debug.GaugeMaxValue
            Get
                Return Me.Panel.GaugeMaxValue
            End Get
        End Property

        Public ReadOnly Property GaugeMinValue As Double Implements IPanel_Debug.GaugeMinValue
            Get
                Return Me.Panel.GaugeMinValue
            End Get
        End Property

        Public ReadOnly Property GaugeStyleType As GaugeStyleTypes Implements IPanel_Debug.GaugeStyleType
            Get
                Return Me.Panel.GaugeStyleType
            End Get
        End Property

        Public ReadOnly Property GaugeFlipColors As Boolean Implements IPanel_Debug.GaugeFlipColors
            Get
                Return Me.Panel.GaugeFlipColors
            End Get
        End Property

        Public ReadOnly Property MapShowScale As Boolean Implements IPanel_Debug.MapShowScale
            Get
                Return Me.Panel.MapShowScale
            End Get
        End Property

        Public ReadOnly Property MapShowNavigationControls As Boolean Implements IPanel_Debug.MapShowNavigationControls
            Get
                Return Me.Panel.MapShowNavigationControls
            End Get
        End Property

        Public ReadOnly Property MapShowCoordinates As Boolean Implements IPanel_Debug.MapShowCoordinates
            Get
                Return Me.Panel.MapShowCoordinates
            End Get
        End Property

        Public ReadOnly Property MapShapeMaxValue As Double? Implements IPanel_Debug.MapShapeMaxValue
            Get
                Return Me.Panel.MapShapeMaxValue
            End Get
        End Property

        Public ReadOnly Property MapShapeMinValue As Double? Implements IPanel_Debug.MapShapeMinValue
            Get
                Return Me.Panel.MapShapeMinValue
            End Get
        End Property

        Public ReadOnly Property MapShapeNumSteps As Integer Implements IPanel_Debug.MapShapeNumSteps
            Get
                Return Me.Panel.MapShapeNumSteps
            End Get
        End Property

        Public ReadOnly Property MapShapeNumColors As Integer Implements IPanel_Debug.MapShapeNumColors
            Get
                Return Me.Panel.MapShapeNumColors
            End Get
        End Property

        Public ReadOnly Property RangeChartType As RangeChartType Implements IPanel_Debug.RangeChartType
            Get
                Return Me.Panel.RangeChartType
            End Get
        End Property

        Public ReadOnly Property AllowPropagateFilters As Boolean Implements IPanel_Debug.AllowPropagateFilters
            Get
                Return Me.Panel.AllowPropagateFilters
            End Get
        End Property


        Public ReadOnly Property DataInputAllowInsert As Boolean Implements IPanel_Debug.DataInputAllowInsert
            Get
                Return Me.Panel.DataInputAllowInsert
            End Get
        End Property

        Public ReadOnly Property DataInputAllowDelete As Boolean Implements IPanel_Debug.DataInputAllowDelete
            Get
                Return Me.Panel.DataInputAllowDelete
            End Get
        End Property

        Public ReadOnly Property DataInputBussinessActionForRows As String Implements IPanel_Debug.DataInputBussinessActionForRows
            Get
                Return Me.Panel.DataInputBussinessActionForRows
            End Get
        End Property

        Public ReadOnly Property DataInputBussinessActionAtBeginning As String Implements IPanel_Debug.DataInputBussinessActionAtBeginning
            Get
                Return Me.Panel.DataInputBussinessActionAtBeginning
            End Get
        End Property

        Public ReadOnly Property DataInputBussinessActionAtEnd As String Implements IPanel_Debug.DataInputBussinessActionAtEnd
            Get
                Return Me.Panel.DataInputBussinessActionAtEnd
            End Get
        End Property


        Public ReadOnly Property AditionalFilters As List(Of String) Implements IPanel_Debug.AditionalFilters
            Get
                Return Me.Panel.AditionalFilters
            End Get
        End Property

        Public ReadOnly Property RenreVo As String Implements IPanel_Debug.RenreVo
            Get
                Return Me.Panel.RenreVo
            End Get
        End Property

        Public ReadOnly Property RenreVoSinGuids As String Implements IPanel_Debug.RenreVoSinGuids
            Get
                Return Me.Panel.RenreVo
            End Get
        End Property

        Public ReadOnly Property TieneSeleccion As Boolean Implements IPanel_Debug.TieneSeleccion
            Get
                Return Me.Panel.TieneSeleccion
            End Get
        End Property

        Public ReadOnly Property ValoresSeleccionados As IEnumerable(Of Object) Implements IPanel_Debug.ValoresSeleccionados
            Get
                Return Me.Panel.ValoresSeleccionados
            End Get
        End Property

        Public ReadOnly Property TimestampSeleccion As Date Implements IPanel_Debug.TimestampSeleccion
            Get
                Return Me.Panel.TimestampSeleccion
            End Get
        End Property

        Public ReadOnly Property Caducado As Boolean Implements IPanel_Debug.Caducado
            Get
                ' Maps to the panel's Expired property, which is True only when a last log exists
                ' and that log is flagged as expired.
                Return Me.Panel.Expired
            End Get
        End Property

        Public ReadOnly Property TieneQueEjecutarse As Boolean Implements IPanel_Debug.TieneQueEjecutarse
            Get
                Return Me.Panel.TieneQueEjecutarse
            End Get
        End Property

        Public ReadOnly Property ImpideEjecuionEnPanelesDependientes As Boolean Implements IPanel_Debug.ImpideEjecuionEnPanelesDependientes
            Get
                Return Me.Panel.ImpideEjecuionEnPanelesDependientes
            End Get
        End Property

        Public ReadOnly Property PuedeEjecutar As Boolean Implements IPanel_Debug.PuedeEjecutar
            Get
                ' Exposes the inverse of IsPendingForPreviousSelection: the panel can run unless
                ' some panel that filters it requires a selection and has none.
                Return Not Me.Panel.IsPendingForPreviousSelection
            End Get
        End Property

        Public Sub New(p As DataPanel)
            Me.Panel = p
        End Sub
    End Class

#End Region


#Region "Propiedades Únicas"
    Private _Guid As String
    ''' <summary>
    ''' The Guid identifies the panel to other panels: NotFilteringPanels stores Guid strings, and
    ''' IsIgnoringFiltersFrom compares against this value.
    ''' </summary>
    Public Property Guid As String Implements IPanel.Guid
        Get
            Return Me._Guid
        End Get
        Set(value As String)
            Me._Guid = value
        End Set
    End Property

    Public Shared DefaultGaugeType As System.Type

    ''' <summary>
    ''' Generates an identifier of length 8. A panel that gets a new Guid is no longer matched by
    ''' exclusion lists that named the old one.
    ''' </summary>
    Friend Sub RefreshGuid()
        Me.Guid = CreateGuid(8)
    End Sub


    ''' <summary>
    ''' Sets the owning sheet and marks the panel as initialized. Initialization enables
    ''' CallParentExecute, CallParentForceExecute and the automatic execution inside the DataTable
    ''' setter; before it, those calls do nothing.
    ''' </summary>
    Friend Sub Initialize(sheet As Sheet, catalog As ICommonCatalog)
        Me.Sheet = sheet
        Me._IsInitialized = True
    End Sub


#Disable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    ''' <summary>
    ''' Valor del catálogo usado por el panel
    ''' </summary>
    ''' <remarks>El catálogo puede ser diferente al de la hoja o el informe en el que se encuentra el panel para las operaciones de copiar, pegar o mover hojas de un informe a otro.</remarks>
#Enable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    Private _Catalogo As ICommonCatalog


    Public Property Catalogo As ICommonCatalog
        Get
            ' An explicitly assigned catalog takes precedence. Otherwise the dashboard's catalog
            ' is used, and the result is Nothing when there is neither a catalog nor a dashboard.
            Return If(Me._Catalogo, Me.Dashboard?.Catalogo)
        End Get
        Set(value As ICommonCatalog)
            Me._Catalogo = value
            ' The query is told to refresh after the catalog changes. The null-conditional call
            ' lets the catalog be assigned before any query exists.
            Me.Consulta?.UpdateCatalog()
        End Set
    End Property

    ''' <summary>
    ''' Se produce cuando cambia el estado
    ''' </summary>
    Public Event EstadoCambiado(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Devuelve el estado de la consulta
    ''' </summary>
    ''' <remarks>ValoresPosibles son
    ''' UnInitiated(no se ha ejecutado ninguna vez la consulta). 
    ''' Actualizado.
    ''' ConError: la ultima ejecución ha tenido problemas.
    ''' Actualizando.
    ''' Pendiente.
    ''' Undefined. La consulta no está bien definida.
    ''' </remarks>
    Public ReadOnly Property Estado As PanelState
        Get
            ' Cases are checked in priority order. An undefined query comes first, then columns in
            ' the middle of a change, then a log that is valid for the current text, then a
            ' blocking selection. For example, a well-defined query with a non-expired, finished,
            ' error-free log whose text matches and real data gives Updated. If another panel's
            ' selection changes this panel's filters, the text no longer matches and the result
            ' falls to PendingSelection or Pending.
            Dim logActual = Me.UltimoLog
            Dim nuevoEstado As PanelState
            If Not ConsultaBienDefinida Then
                nuevoEstado = PanelState.Undefined
            ElseIf Consulta.Columns.IsCollectionBeingModified Then
                ' Returns early without storing the state or raising EstadoCambiado, so a column
                ' edit in progress does not produce a change notification.
                Return PanelState.Pending
            ElseIf logActual IsNot Nothing AndAlso Not logActual.Expired AndAlso Me.Catalogo.AreEquivalent(Me.RenreVo, logActual.OriginalRenreVo) Then
                If logActual.Ejecutando Then
                    nuevoEstado = PanelState.Executing
                ElseIf logActual.Exception IsNot Nothing Then
                    nuevoEstado = PanelState.UpdatedWithErrors
                ElseIf Me.IsDataObsolete OrElse Me.DataTable Is Me.EmptyDataTable Then
                    nuevoEstado = PanelState.Pending
                Else
                    nuevoEstado = PanelState.Updated
                End If
            ElseIf Me.IsPendingForPreviousSelection Then
                nuevoEstado = PanelState.PendingSelection
            Else
                nuevoEstado = PanelState.Pending
            End If
            ' The event is raised from inside a getter, so any read of Estado can notify
            ' listeners. A listener that reads Estado again sees the stored value and does not
            ' raise the event a second time.
            If Me._Estado <> nuevoEstado Then
                Me._Estado = nuevoEstado
                RaiseEvent EstadoCambiado(Me, EventArgs.Empty)
            End If
            Return Me._Estado
        End Get
    End Property

    Private _Estado As PanelState

    Public ReadOnly Property TextoError As String
        Get
            ' Only exceptions that are not SydadexException count as errors. TextoAdvertencia
            ' reports SydadexException messages instead, so each logged exception appears in
            ' exactly one of the two texts.
            If Me.UltimoLog IsNot Nothing AndAlso Me.UltimoLog.Exception IsNot Nothing AndAlso Not TypeOf (Me.UltimoLog.Exception) Is SydadexException Then
                Return Me.UltimoLog.Exception.Message
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property TextoAdvertencia As String
        Get
            ' The first branch that matches wins. A SydadexException from the last run outranks
            ' every structural check. After that, tables get their own check, and every other type
            ' is first checked for non-numeric indicators before its type-specific rules.
            If Me.UltimoLog IsNot Nothing AndAlso TypeOf (Me.UltimoLog.Exception) Is SydadexException Then
                Return Me.UltimoLog.Exception.Message
            ElseIf Me.Type.EsTabla Then
                Return TablesVerifications(Me.Consulta.Columns, Me.Type)
            ElseIf Me.Consulta.Columns.IndicadoresNoNumericos(Me.DataTable).Count > 0 Then
                Return Literals.ThisViewCannotBeRepresentedBecauseIndicatorReturnsNonNumericalData
            ElseIf Me.Type.EsGrafico Then
                ' Charts are validated against DataTableActivo, which can be the pivoted table
                ' when arguments are swapped.
                Return ComprobacionesGraficos(Me.Consulta.Columns, Me.DataTableActivo, Me.Type)
            ElseIf Me.Type.EsVelocimetro Then
                Return Me.TextoErrorVelocimetro
            ElseIf Me.Type.EsMapa Then
                Return ComprobacionesMapas(Me.Consulta.Columns, Me.DataTableActivo, Me.Type)
            ElseIf Me.Type = PanelType.DateSelector Then
                Return Me.TextoErrorRange
            ElseIf Me.Type = PanelType.Scheduler Then
                Return Me.ComprobacionesDeSchedule(Me.Consulta.Columns)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the first message that applies, or Nothing. Funnels allow at most one useful
    ''' dimension and need at least one indicator. Other charts need both dimensions and indicators.
    ''' Stock charts need exactly one dimension and 3 or 4 indicators. More than two dimensions, or
    ''' two dimensions with several indicators, is rejected. Scatter charts need 2 or 3 indicators.
    ''' Row limits are checked last: for example, a pie chart with 1500 rows fails while a line
    ''' chart with 1500 rows passes.
    ''' </summary>
    Public Shared Function ComprobacionesGraficos(columnas As QueryColumnCollection, dt As System.Data.DataTable, pType As PanelType) As String
        Dim indicadoresUtiles = columnas.IndicadoresUtiles
        Dim dimensionesUtiles = columnas.DimensionesUtiles
        If pType = PanelType.Funnel Then
            'Caso especial para embudos
            If dimensionesUtiles.Count > 1 Then
                Return Literals.TheFunnelChartOnlySupportsOneDimensionAsMaximum
            ElseIf indicadoresUtiles.Count = 0 Then
                Return Literals.ThereIsNotEnoughDataToRepresentAChart
            End If
        ElseIf dimensionesUtiles.Count = 0 Or indicadoresUtiles.Count = 0 Then
            Return Literals.ThereIsNotEnoughDataToRepresentAChart
        ElseIf pType.EsDeStock AndAlso (Not {3, 4}.Contains(indicadoresUtiles.Count) Or dimensionesUtiles.Count <> 1) Then
            Return Literals.StockChartsNeedOneDimensionAndThreeOrFourIndicators

        ElseIf (dimensionesUtiles.Count > 2) OrElse (indicadoresUtiles.Count > 1 AndAlso dimensionesUtiles.Count > 1) Then
            Return Literals.ThereAreTooManyArgumentsToRepresentTheChart
        ElseIf pType.EsDeDispersion Then
            ' Los gráficos XY necesitan al menos 2 indicadores, y como máximo 3
            If indicadoresUtiles.Count < 2 Then
                Return Literals.ScatterChartsNeedAtLeastTwoIndicatorsInOrderToShowTheXAxisAndYAxis
            ElseIf indicadoresUtiles.Count > 3 Then
                Return Literals.ScatterChartsAtMostAllowThreeIndicatorsInOrderToShowTheXAxysYAxisAndThickness
            End If
        End If

        ' The funnel and scatter branches fall through to these limits when they find nothing, so
        ' every chart type is subject to the row caps. Bar and pie charts use 1000 and all charts
        ' use 10000.
        If pType.SuperType = PanelSuperType.Bar OrElse pType.SuperType = PanelSuperType.Pie Then
            If dt.Rows.Count > 1000 Then
                Return Literals.CannotRepresentBarOrPieChartsWithMoreThanThousandRecords
            End If
        End If

        If dt.Rows.Count > 10000 Then
            Return Literals.CannotRepresentAnyKindOfChartWithMoreThanTenThousandRecords
        End If
        Return Nothing
    End Function

    Private Function TextoErrorVelocimetro() As String
        ' No message is given while the panel is not Updated, because the row count is not
        ' meaningful before data arrives. Once updated, the gauge needs at least one indicator and
        ' exactly one row. Reading Estado here can raise EstadoCambiado.
        If Me.Estado <> PanelState.Updated OrElse (Me.NumIndicadores >= 1 AndAlso Me.DataTable.Rows.Count = 1) Then
            Return Nothing
        Else
            Return Literals.TheGaugeCanOnlyBeRepresentedWhenThereIsOnlyOneValue
        End If
    End Function

    ''' <summary>
    ''' Only PivotTable is validated, and it counts all dimensions and indicators rather than only
    ''' the useful ones. For example, two dimensions with two indicators fails on the
    ''' single-indicator rule, and one dimension with no indicator fails on the missing indicator.
    ''' </summary>
    Public Shared Function TablesVerifications(columnas As QueryColumnCollection, pType As PanelType) As String
        Dim dimensiones = columnas.Dimensiones
        If pType = PanelType.PivotTable Then
            If dimensiones.Count > 2 Then
                Return Literals.ThePivotTableAsMaximumAllowsTwoDimensions
            ElseIf dimensiones.Count = 2 AndAlso columnas.Indicadores.Count > 1 Then
                Return Literals.ThePivotTableOnlyAllowsOneIndicatorWheItIsShownWithTwoDimensions
            ElseIf columnas.Indicadores.Count = 0 Then
                Return Literals.ThePivotTableNeedsAnIndicator
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The checks run in order: the dimension limit for circular maps, the geographic dimension
    ''' every type except TreeMap needs, the type-specific catalog requirements, and then the
    ''' coordinate list and a cap of 2000 rows. TreeMap skips the geographic checks and only
    ''' validates dimensions and indicators.
    ''' </summary>
    Public Shared Function ComprobacionesMapas(columnas As QueryColumnCollection, dt As System.Data.DataTable, pType As PanelType) As String
        Dim indicadoresUtiles = columnas.IndicadoresUtiles
        Dim dimensionesGeograficas = columnas.DimensionesGeograficas
        Dim dimensionesUtiles = columnas.DimensionesUtiles

        If pType = PanelType.MapCircular AndAlso dimensionesUtiles.Count > 2 Then
            Return Literals.ThisMapAtMostAcceptsTwoDimensions
        ElseIf pType <> PanelType.TreeMap AndAlso dimensionesGeograficas.Count = 0 Then
            Return Literals.MapsRequireOneGeographicDimension
        ElseIf pType = PanelType.MapCircular Then
            If indicadoresUtiles.Count = 0 Then
                Return Literals.PieChartsMapsNeedAtLeastOneIndicator
            ElseIf indicadoresUtiles.Count > 1 AndAlso dimensionesUtiles.Count = 2 Then
                Return Literals.WhenTwoDimensionsPieChartMapsOnlySupportsOneIndicator
            ElseIf dimensionesGeograficas.First.SydadexExpression.BusinessItem.GeographyLatitudeField Is Nothing Then
                Return String.Format(Literals.TheLatitudeFieldHasForParameterHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.First.Alias)
            ElseIf dimensionesGeograficas.First.SydadexExpression.BusinessItem.GeographyLongitudeField Is Nothing Then
                Return String.Format(Literals.TheLengthFieldForPArameterHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.First.Alias)
            End If
        ElseIf pType = PanelType.MapColorized Then
            ' Exactly one geographic dimension and exactly one useful indicator are required here,
            ' which is what makes the later Single calls valid.
            If Not dimensionesGeograficas.Count = 1 Or Not indicadoresUtiles.Count = 1 Then
                Return Literals.ThisChartCanOnlyBeConstructedFromAGrographicalDimensionAndAnIndicator
            ElseIf dimensionesGeograficas.Single.RutaDeMapa.IsNullOrEmpty Then
                Return String.Format(Literals.TheMapPathForTheDimensionParameterHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.Single.Alias)
            ElseIf dimensionesGeograficas.Single.AttributoDeMapa.IsNullOrEmpty Then
                Return String.Format(Literals.TheAttributeToLinkParameterWithTheMapHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.Single.Alias)
            ElseIf dimensionesGeograficas.Single.SydadexExpression.BusinessItem.GeographyIdFieldLinkToMapAttribute Is Nothing Then
                Return String.Format(Literals.TheIdFieldToLinkParameterWithMapHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.Single.Alias)
            End If
        ElseIf pType = PanelType.TreeMap Then
            If dimensionesUtiles.Count = 0 Then
                Return Literals.ThisChartRequiresAtLeastOneDimension
            ElseIf indicadoresUtiles.Count = 0 Then
                Return Literals.ThisChartRequiresAnIndicator
            ElseIf indicadoresUtiles.Count > 1 Then
                Return Literals.ThisChartOnlyAllowsOneIndicator
            End If
        End If

        ' For non-TreeMap types the earlier return on zero geographic dimensions guarantees that
        ' First finds an element.
        If pType <> PanelType.TreeMap AndAlso dimensionesGeograficas.First.ListadoDeCoordenadas Is Nothing Then
            Return String.Format(Literals.ItWasNotPossibleToObtainTheCoordinatesListForTheDimensionParameterBetweenQuotes, dimensionesGeograficas.First.Alias)
        ElseIf dt.Rows.Count > 2000 Then
            Return Literals.CannotBeRepresentedMapsWithMoreThanTwoThousandRecords
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Needs exactly one dimension and one indicator, counting all columns. The dimension's data
    ''' type is checked only once the panel is Updated, because the DataTable columns are known only
    ''' after a run. The column is looked up by FieldName.
    ''' </summary>
    Private Function TextoErrorRange()
        Dim indicadoresUtiles = Me.Consulta.Columns.Indicadores
        Dim dimensiones = Me.Consulta.Columns.Dimensiones

        If dimensiones.Count <> 1 Or indicadoresUtiles.Count <> 1 Then
            Return Literals.TheDatePickerCanOnlyBeRepresentedWithADateDimensionAndAnIndicator
        ElseIf Me.Estado = PanelState.Updated AndAlso Me.DataTable.Columns(dimensiones.Single.FieldName).DataType IsNot GetType(Date) Then
            Return String.Format(Literals.TheDataOfTheDimensionParameterAreNotDates, dimensiones.Single.Alias)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Needs at least one DateTime dimension and at least one column beyond the dates. For example,
    ''' a single date column fails, two date dimensions alone fail, and one date dimension plus an
    ''' indicator passes.
    ''' </summary>
    Public Shared Function ComprobacionesDeSchedule(columnas As QueryColumnCollection) As String
        Dim dimensionesConFecha = columnas.DimensionsOfType(Of DateTime).ToList

        If dimensionesConFecha.Count = 0 Then
            Return Literals.TheCalendarNeedsADateDimension
        ElseIf columnas.Count = 1 OrElse (dimensionesConFecha.Count = 2 AndAlso columnas.Count = 2) Then
            Return Literals.TheCalendarRequiresAnyDataToShowInAdditionToTheDate
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Both texts are computed, and TextoAdvertencia may read Estado and the data tables, so this
    ''' call is not cheap.
    ''' </summary>
    Public Function TieneErrorOAdvertencia() As Boolean
        Return Not String.IsNullOrEmpty(Me.TextoError) OrElse Not String.IsNullOrEmpty(Me.TextoAdvertencia)
    End Function

    Public ReadOnly Property ConsultaBienDefinida As Boolean
        Get
            ' A query with zero columns counts as undefined, which makes Estado return Undefined
            ' and stops TieneQueEjecutarse.
            Return Me.Consulta IsNot Nothing AndAlso Me.Consulta.Columns.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Reference to the sheet containing the panel
    ''' </summary>
    ''' <remarks>The parent sheet of a panel also can change when moving between sheets</remarks>
    Private _Sheet As Sheet
    Public Property Sheet As Sheet
        Get
            Return Me._Sheet
        End Get

        Set(value As Sheet)
            Me._Sheet = value
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether the panel is visible
    ''' </summary>
    ''' <remarks>The panel is visible if its parent sheet is visible and has it as visible </remarks>
    Public ReadOnly Property IsVisible As Boolean
        Get
            ' A panel without a sheet is treated as visible. With a sheet, the sheet must be
            ' visible and must list this panel among its visible panels.
            If Me.Sheet IsNot Nothing Then
                Return Me.Sheet.EsVisible AndAlso Me.Sheet.VisiblePanels.Contains(Me)
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' The explicit IPanel implementation. Reads return the typed Sheet, and the setter throws.
    ''' </summary>
    Private Property SheetOrReportSheet As ISheet Implements IPanel.Sheet
        Get
            Return Me.Sheet
        End Get
        Set(value As ISheet)
            Throw New NotImplementedException
        End Set
    End Property

    Public ReadOnly Property Dashboard As Dashboard
        Get
            ' Both Dashboard and ParentReport are Nothing when the panel has no sheet. Many
            ' members below dereference them directly, so they need a placed panel.
            Return Me.Sheet?.Dashboard
        End Get
    End Property

    Public ReadOnly Property ParentReport As Report
        Get
            Return Me.Sheet?.Report
        End Get
    End Property

    Private _IsInitialized As Boolean
    Public ReadOnly Property IsInitialized As Boolean
        Get
            Return Me._IsInitialized
        End Get
    End Property


#End Region

#Region "Constructores"
    ''' <summary>
    ''' Field initializers run before this body, so DataTable is still the EmptyDataTable
    ''' placeholder here. The row-state filter includes Deleted rows and the current version of
    ''' modified rows, so the default view of this table keeps showing rows that were edited or
    ''' marked for deletion.
    ''' </summary>
    Public Sub New()
        Me.RefreshGuid()

        'Fuerza que se asigne el dataSet al dataTable
        Me.DataTable.AssignDataSet()
        Me.DataTable.DefaultView.RowStateFilter = DataViewRowState.Unchanged Or DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent

    End Sub

    ''' <summary>
    ''' Marks the panel initialized directly, without going through Initialize.
    ''' </summary>
    Public Sub New(sheet As Sheet)
        Me.New()
        Me.Sheet = sheet
        Me._IsInitialized = True
    End Sub
#End Region

#Region "Propiedades"

    Public Property FontProperties As IFontProperties Implements IPanel.FontProperties

#Region "Indica si el panel debería respetar la seleccion realizada por el usuario en otros paneles"
    ''' <summary>
    ''' When True and this panel has no selection, ImpideEjecuionEnPanelesDependientes holds back
    ''' every panel that this one filters.
    ''' </summary>
    Public Property IsSelectionRequired As Boolean Implements IPanel.IsSelectionRequired

#End Region

#Region "Indica si se visualiza el panel con bloqueo y sin funciones de actualización de la consulta"
    Private _BloquearConsulta As Boolean

    Public Property LockQuery As Boolean Implements IPanel.LockQuery
        Get
            Return Me._BloquearConsulta
        End Get
        Set(value As Boolean)
            Me._BloquearConsulta = value
        End Set
    End Property

    ''' <summary>
    ''' A read-only dashboard or a locked query blocks edits. AddIntoQuery checks this gate, and the
    ''' other Add methods below do not.
    ''' </summary>
    Public ReadOnly Property AllowChangesOnQuery As Boolean
        Get
            If Me.Dashboard IsNot Nothing Then
                Return Not Me.Dashboard.IsReadOnly AndAlso Not Me.LockQuery
            Else
                Return Not Me.LockQuery
            End If
        End Get
    End Property

#End Region

#Region "Permite modificar desde fuera la consulta"
    Private _AllowPropagateFilters As Boolean = True

    Public Property AllowPropagateFilters As Boolean Implements IPanel.AllowPropagateFilters
        Get
            Return Me._AllowPropagateFilters
        End Get
        Set(value As Boolean)
            Me._AllowPropagateFilters = value
        End Set
    End Property
#End Region

#Region "Opciones sobre presentación y comportamiento sobre paneles tipo tabla"

    Private _PermitirMoverColumnas As Boolean = True
    Public Property AllowMoveColumns As Boolean Implements IPanel.AllowMoveColumns
        Get
            Return Me._PermitirMoverColumnas
        End Get
        Set(value As Boolean)
            Me._PermitirMoverColumnas = value
        End Set
    End Property

    Private _TablaFormato As String
    Public Property GridFormat As String Implements IPanel.GridFormat
        Get
            Return Me._TablaFormato
        End Get
        Set(value As String)
            Me._TablaFormato = value
        End Set
    End Property

    Private _TablaDinamicaFormato As String
    Public Property DynamicGridFormat As String Implements IPanel.DynamicGridFormat
        Get
            Return Me._TablaDinamicaFormato
        End Get
        Set(value As String)
            Me._TablaDinamicaFormato = value
        End Set
    End Property


    Public Property DrillItems As IEnumerable(Of IDrillItem) Implements IPanel.DrillItems


#End Region

#Region "Informacion relacionada con la disposicion en pantalla"
#Disable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    ''' <summary>
    ''' Name of the pane to display
    ''' </summary>
    ''' <remarks>Se usa en el ControlPanel para mostrar el nombre del panel</remarks>
#Enable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    Public Property Name As String Implements IPanel.Name
    Private Const DefaultPanelName As String = "Panel 1"
    ''' <summary>
    ''' Falls back to a name based on position. For example, the third panel in its sheet gets
    ''' Literals.PanelParameter formatted with 3. If the sheet does not list the panel, IndexOf
    ''' returns -1 and the number shown is 0.
    ''' </summary>
    Public ReadOnly Property NameNotNull As String Implements IPanel.NameNotNull
        Get
            If Not Name.IsNullOrEmpty Then
                Return Name
            ElseIf Me.Sheet IsNot Nothing Then
                Return String.Format(Language.Literals.PanelParameter, Me.Sheet.Paneles.IndexOf(Me) + 1)
            Else
                Return DefaultPanelName
            End If
        End Get
    End Property

#End Region

#Region "Tipo de panel"

    Private _TipoPanel As PanelType = PanelType.Table

    Public Property Type As PanelType Implements IPanel.Type
        Get
            Return Me._TipoPanel
        End Get
        Set(value As PanelType)
            ' Switching to Scheduler creates SchedulerProperties only if none exist. Switching to
            ' another type keeps them, so switching back restores the earlier scheduler settings.
            If value = PanelType.Scheduler AndAlso Me.SchedulerProperties Is Nothing Then
                Me.SchedulerProperties = New SchedulerProperties
            End If
            Me._TipoPanel = value
        End Set
    End Property

#End Region

#Region "Propiedades relativas a la tabla"
    Private _TableOptions As TableOptions
    Public Property TableOptions As TableOptions Implements IPanel.TableOptions
        Get
            ' Created on first read, so callers never get Nothing unless Nothing was assigned and
            ' the property has not been read since.
            If Me._TableOptions Is Nothing Then
                Me._TableOptions = New TableOptions()
            End If
            Return Me._TableOptions
        End Get
        Set(value As TableOptions)
            Me._TableOptions = value
        End Set
    End Property

    Private _TablaCombinarCeldas As Boolean
    Public Property TableCellMerge As Boolean Implements IPanel.TableCellMerge
        Get
            Return Me._TablaCombinarCeldas
        End Get
        Set(value As Boolean)
            Me._TablaCombinarCeldas = value
        End Set
    End Property

    Private _TablaMostrarAgrupamiento As Boolean = False
    Public Property ShowGroupbox As Boolean Implements IPanel.ShowGroupbox
        Get
            Return Me._TablaMostrarAgrupamiento
        End Get
        Set(value As Boolean)
            Me._TablaMostrarAgrupamiento = value
        End Set
    End Property

    Private _TableTotalSummaryLocation As TableTotalSummaryLocation = Common.TableTotalSummaryLocation.Bottom
    Public Property TableTotalSummaryLocation As TableTotalSummaryLocation Implements IPanel.TableTotalSummaryLocation
        Get
            Return Me._TableTotalSummaryLocation
        End Get
        Set(value As TableTotalSummaryLocation)
            Me._TableTotalSummaryLocation = value
        End Set
    End Property

    Private _TablaMostrarCabecerasColumnas As Boolean = True
    Public Property ShowHeaders As Boolean Implements IPanel.ShowHeaders
        Get
            Return Me._TablaMostrarCabecerasColumnas
        End Get
        Set(value As Boolean)
            Me._TablaMostrarCabecerasColumnas = value
        End Set
    End Property

    Private _TablaMostrarCabecerasFilas As Boolean = False
    Public Property ShowRowHeaders As Boolean Implements IPanel.ShowRowHeaders
        Get
            Return Me._TablaMostrarCabecerasFilas
        End Get
        Set(value As Boolean)
            Me._TablaMostrarCabecerasFilas = value
        End Set
    End Property

    Private _PivotTableColumnTotalsLocation As PivotTableColumnTotalsLocation = Common.PivotTableColumnTotalsLocation.Right
    Public Property PivotTableColumnTotalsLocation As PivotTableColumnTotalsLocation Implements IPanel.PivotTableColumnTotalsLocation
        Get
            Return Me._PivotTableColumnTotalsLocation
        End Get
        Set(value As PivotTableColumnTotalsLocation)
            Me._PivotTableColumnTotalsLocation = value
        End Set
    End Property

    Private _PivotTableShowColumnGrandTotals As Boolean = True
    Public Property PivotTableShowColumnGrandTotals As Boolean Implements IPanel.PivotTableShowColumnGrandTotals
        Get
            Return Me._PivotTableShowColumnGrandTotals
        End Get
        Set(value As Boolean)
            Me._PivotTableShowColumnGrandTotals = value
        End Set
    End Property

    Private _PivotTableShowColumnTotals As Boolean
    Public Property PivotTableShowColumnTotals As Boolean Implements IPanel.PivotTableShowColumnTotals
        Get
            Return Me._PivotTableShowColumnTotals
        End Get
        Set(value As Boolean)
            Me._PivotTableShowColumnTotals = value
        End Set
    End Property

    Private _PivotTableRowTotalsLocation As PivotTableRowTotalsLocation = Common.PivotTableRowTotalsLocation.InRow
    Public Property PivotTableRowTotalsLocation As PivotTableRowTotalsLocation Implements IPanel.PivotTableRowTotalsLocation
        Get
            Return Me._PivotTableRowTotalsLocation
        End Get
        Set(value As PivotTableRowTotalsLocation)
            Me._PivotTableRowTotalsLocation = value
        End Set
    End Property

    Private _PivotTableShowRowGrandTotals As Boolean = True
    Public Property PivotTableShowRowGrandTotals As Boolean Implements IPanel.PivotTableShowRowGrandTotals
        Get
            Return Me._PivotTableShowRowGrandTotals
        End Get
        Set(value As Boolean)
            Me._PivotTableShowRowGrandTotals = value
        End Set
    End Property


    Private _PivotTableShowRowTotals As Boolean = True
    Public Property PivotTableShowRowTotals As Boolean Implements IPanel.PivotTableShowRowTotals
        Get
            ' With InRow location the getter reports True whatever was stored. The stored value is
            ' still kept and takes effect when the location changes.
            If Me.PivotTableRowTotalsLocation = Common.PivotTableRowTotalsLocation.InRow Then
                Return True
            End If
            Return Me._PivotTableShowRowTotals
        End Get
        Set(value As Boolean)
            Me._PivotTableShowRowTotals = value
        End Set
    End Property

#End Region

#Region "Chart Options"
    Private _ChartOptions As ChartOptions
    Public Property ChartOptions As ChartOptions Implements IPanel.ChartOptions
        Get
            If Me._ChartOptions Is Nothing Then
                Me._ChartOptions = New ChartOptions
            End If

            Return Me._ChartOptions
        End Get
        Set(value As ChartOptions)
            Me._ChartOptions = value
        End Set
    End Property

#End Region

#Region "Opciones del panel velocímetro"
    Private _ValorMaximoVelocimtro As Double = 100
    Public Property GaugeMaxValue As Double Implements IPanel.GaugeMaxValue
        Get
            Return Me._ValorMaximoVelocimtro
        End Get
        Set(value As Double)
            Me._ValorMaximoVelocimtro = value
        End Set
    End Property

    Private _ValorMinimoVelocimtro As Double = 0
    Public Property GaugeMinValue As Double Implements IPanel.GaugeMinValue
        Get
            Return Me._ValorMinimoVelocimtro
        End Get
        Set(value As Double)
            Me._ValorMinimoVelocimtro = value
        End Set
    End Property

    Private _GaugeStyleType As GaugeStyleTypes = GaugeStyleTypes.Default

    Public Property GaugeStyleType As GaugeStyleTypes Implements IPanel.GaugeStyleType
        Get
            Return Me._GaugeStyleType
        End Get
        Set(value As GaugeStyleTypes)
            Me._GaugeStyleType = value
        End Set
    End Property

    Private _VoltearColoresVelocimetro As Boolean
    Public Property GaugeFlipColors As Boolean Implements IPanel.GaugeFlipColors
        Get
            Return Me._VoltearColoresVelocimetro
        End Get
        Set(value As Boolean)
            Me._VoltearColoresVelocimetro = value
        End Set
    End Property

#End Region

#Region "Opciones de panel Mapa"
    Private _MapaMostrarEscala As Boolean
    Public Property MapShowScale As Boolean Implements IPanel.MapShowScale
        Get
            Return Me._MapaMostrarEscala
        End Get
        Set(value As Boolean)
            Me._MapaMostrarEscala = value
        End Set
    End Property

    Private _MapaMostrarControlesNavegacion As Boolean
    Public Property MapShowNavigationControls As Boolean Implements IPanel.MapShowNavigationControls
        Get
            Return Me._MapaMostrarControlesNavegacion
        End Get
        Set(value As Boolean)
            Me._MapaMostrarControlesNavegacion = value
        End Set
    End Property

    Private _MapaMostrarCoordenadas As Boolean
    Public Property MapShowCoordinates As Boolean Implements IPanel.MapShowCoordinates
        Get
            Return Me._MapaMostrarCoordenadas
        End Get
        Set(value As Boolean)
            Me._MapaMostrarCoordenadas = value
        End Set
    End Property

    Private _MapaShapeValorMaximo As Double?

    Public Property MapShapeMaxValue As Double? Implements IPanel.MapShapeMaxValue
        Get
            Return Me._MapaShapeValorMaximo
        End Get
        Set(value As Double?)
            Me._MapaShapeValorMaximo = value
        End Set
    End Property

    Private _MapaShapeValorMinimo As Double?

    Public Property MapShapeMinValue As Double? Implements IPanel.MapShapeMinValue
        Get
            Return Me._MapaShapeValorMinimo
        End Get
        Set(value As Double?)
            Me._MapaShapeValorMinimo = value
        End Set
    End Property

    Private _MapaShapeNumColores As Int32 = 1
    Public Property MapShapeNumColors As Int32 Implements IPanel.MapShapeNumColors
        Get
            Return Me._MapaShapeNumColores
        End Get
        Set(value As Int32)
            Me._MapaShapeNumColores = value
        End Set
    End Property

    Private _MapaShapeNumEscalas As Int32 = 8
    Public Property MapShapeNumSteps As Int32 Implements IPanel.MapShapeNumSteps
        Get
            Return Me._MapaShapeNumEscalas
        End Get
        Set(value As Int32)
            Me._MapaShapeNumEscalas = value
        End Set
    End Property

    Private _MapCircleCalculateSizeFromIndicator As Boolean = True
    Public Property MapCircleCalculateSizeFromIndicator As Boolean Implements IPanel.MapCircleCalculateSizeFromIndicator
        Get
            Return Me._MapCircleCalculateSizeFromIndicator
        End Get
        Set(value As Boolean)
            Me._MapCircleCalculateSizeFromIndicator = value
        End Set
    End Property

#End Region

#Region "Opciones del panel Rango"
    Private _RangoTipoGrafico As RangeChartType = Common.RangeChartType.Area
    Public Property RangeChartType As RangeChartType Implements IPanel.RangeChartType
        Get
            Return Me._RangoTipoGrafico
        End Get
        Set(value As RangeChartType)
            Me._RangoTipoGrafico = value
        End Set
    End Property
#End Region

#Region "Opciones del panel Scheduler"
    Private _SchedulerProperties As ISchedulerProperties
    Public Property SchedulerProperties As ISchedulerProperties Implements IPanel.SchedulerProperties
        Get
            Return Me._SchedulerProperties
        End Get
        Set(value As ISchedulerProperties)
            Me._SchedulerProperties = value
        End Set
    End Property

#End Region

#Region "Paleta Seleccionada"
    Public Property ActualChartPalette As ChartPalette
        Get
            ' The Default palette is resolved to the dashboard's palette, so this getter needs the
            ' panel to belong to a dashboard.
            If Me.ChartOptions.Appearance.Palette = Common.ChartPalette.Default Then
                Return Me.Dashboard.DefaultChartPalete
            Else
                Return Me.ChartOptions.Appearance.Palette
            End If
        End Get
        Set(value As ChartPalette)
            Me.ChartOptions.Appearance.Palette = value
        End Set
    End Property

#End Region

#Region "Orden de argumentos"

    ''' <summary>
    ''' Acts only on initialized chart panels with exactly two useful dimensions and exactly one
    ''' ordering column. If that ordering column is the effective first dimension, ordering moves to
    ''' the second dimension (Orden 0), and the first dimension is given Orden -1.
    ''' </summary>
    Private Sub CambiarOrdenSiDebe()
        If Me.IsInitialized AndAlso Me.Type.EsGrafico AndAlso Me.Columnas.DimensionesUtiles.Count = 2 Then
            Dim columnasOrdenadas = Me.Columnas.ColumnasOrden.ToList
            ' Reads the swap value still stored, because the ArgumentsSwapped setter calls this
            ' before saving the new value.
            Dim deberiaSerElPrimerArgumento = Me.Type.SentidoRealArgumentosIntercambiados(Me.ArgumentsSwapped)
            If columnasOrdenadas.Count = 1 Then
                Dim columnaPrimeraDimension = Me.Columnas.ColumnaPrimeraDimensionEfectiva(deberiaSerElPrimerArgumento)
                If columnasOrdenadas.Single Is columnaPrimeraDimension Then

                    Me.Columnas.ColumnaSegundaDimensionEfectiva(Me.Type.SentidoRealArgumentosIntercambiados(Me.ArgumentsSwapped)).Orden = 0
                    columnaPrimeraDimension.Orden = -1
                End If
            End If
        End If
    End Sub

    Public Property ArgumentsSwapped As Boolean
        Get
            Return Me.ChartOptions.Appearance.ArgumentsSwapped
        End Get
        Set(value As Boolean)
            ' Reordering happens before the new value is stored, so it is based on the previous
            ' swap state. It is skipped until a query exists.
            If Me._Consulta IsNot Nothing Then
                Me.CambiarOrdenSiDebe()
            End If
            Me.ChartOptions.Appearance.ArgumentsSwapped = value
        End Set
    End Property
#End Region

#Region "Propiedades del Panel"
    Public ReadOnly Property NumIndicadores As Integer
        Get
            If Me.Consulta IsNot Nothing Then
                Return Me.Consulta.NumIndicadores
            Else
                Return 0
            End If
        End Get
    End Property

    Private _MostrarFiltros As Boolean
    Public Property ShowFilters As Boolean Implements IPanel.ShowFilters
        Get
            Return Me._MostrarFiltros
        End Get
        Set(value As Boolean)
            Me._MostrarFiltros = value
        End Set
    End Property

    ''' <summary>
    ''' WithEvents wires RequestUpdateEvent to UpdateQuery. Assigning a new query moves the handler
    ''' to the new instance automatically.
    ''' </summary>
    Private WithEvents _Consulta As Query
    Public Property Consulta As Query
        Get
            Return Me._Consulta
        End Get
        Set(value As Query)
            ' ChangeQuery and the ParameterDependent assignment both dereference the value, so
            ' assigning Nothing throws. The query only runs when the sheet exists and is visible;
            ' CallParentExecute is still a no-op until the panel is initialized.
            Me.ChangeQuery(value)
            value.ParameterDependent = Me.Dashboard
            If Me.Sheet IsNot Nothing AndAlso Me.Sheet.EsVisible Then
                Me.CallParentExecute()
            End If
        End Set
    End Property

    Public Property PanelQuery As IQuery Implements IPanel.PanelQuery
        Get
            Return Me.Consulta
        End Get
        Set(value As IQuery)
            ' Unlike the Consulta setter, this path does not set ParameterDependent and does not
            ' trigger execution.
            Me.ChangeQuery(DirectCast(value, Query))
        End Set
    End Property

    Private Sub ChangeQuery(nuevaConsulta As Query)
        Me._Consulta = nuevaConsulta
        ' The query keeps a back-reference to the panel that owns it.
        nuevaConsulta.Panel = Me
    End Sub


    Private Function Columnas() As QueryColumnCollection
        ' Nothing when there is no query. AddIntoQuery and the other Add methods dereference the
        ' result without checking.
        Return Me.Consulta?.Columns
    End Function


    Private _ExcludedPanelsThatAffectsMe As IEnumerable(Of String)
    Public Property NotFilteringPanels As IEnumerable(Of String) Implements IPanel.NotFilteringPanels
        Get
            Return Me._ExcludedPanelsThatAffectsMe
        End Get
        Set(value As IEnumerable(Of String))
            ' An empty list is stored as Nothing. Any change triggers a re-execution, because
            ' exclusions change which filters apply.
            Me._ExcludedPanelsThatAffectsMe = value.NullIfEmpty
            Me.CallParentExecute()
        End Set
    End Property

    Public Function IsIgnoringFiltersFrom(panel As DataPanel) As Boolean
        ' Matching is by Guid, and EmptyIfNull covers the case where no exclusions are stored.
        Return Me.NotFilteringPanels.EmptyIfNull.Contains(panel.Guid)
    End Function

    ''' <summary>
    ''' Produces the filters this panel imposes on the panels it affects. No query gives nothing. A
    ''' selection on a bundled query gives an IS IN subquery built from an unbundled clone. A plain
    ''' selection gives the selection's own text. With no selection, a qualify clause or top filter
    ''' restricts dependents, through IS IN, to the rows this panel returns.
    ''' </summary>
    Private Function SelectionFilters() As IEnumerable(Of String)
        Dim consultaPanel = DirectCast(Me.PanelQuery, Query)
        ' A selection can exist and still resolve to zero rows, for example when more than the row
        ' cap match after a data refresh. Such a case is treated like no selection.
        Dim notEmpty As Boolean = Me.TieneSeleccion AndAlso Me.RowsSeleccionadas.Count <> 0 'Esto solo pasa en las pruebas
        If consultaPanel Is Nothing Then
            Return New String() {}
        ElseIf notEmpty And Me.PanelQuery.IsBundled Then
            Dim queryCopy = CType(Me.PanelQuery.SydadexClone, Query)
            Dim cols = queryCopy.Columns
            Dim columnasBundle = cols.Where(Function(c) c.ActualBundle.BundleType = BundleType.Bundle).ToList
            queryCopy.IsBundled = False
            ' Bundle columns are filtered by their bracketed field name instead of their
            ' expression, so the predicate built from the selected rows refers to output columns
            ' of the cloned query.
            columnasBundle.ForEach(Sub(c) c.RenreVoForFilter = c.FieldName.Encorcheta)
            Dim fr = New FilasSeleccionadas(columnasBundle, Me.RowsSeleccionadas)
            queryCopy.FinalFilter = New FinalFilter(New SydadexExpression(fr.RenreVo.JoinAND.ToExpression))
            ' The subquery carries this panel's own additional filters, so filters from further
            ' upstream panels are applied to it as well.
            Dim filtros = String.Join(vbCrLf & "AND ", Me.AditionalFilters().Distinct)
            Return {{"IS IN (",
                            queryCopy.RenreVoSinGuids(filtros).TabuladoTalCual,
                            ")"
                        }.JoinLines
                        }
        ElseIf notEmpty Then
            Return Me.Seleccion.RenreVo
        ElseIf consultaPanel.QualifyClause IsNot Nothing Or consultaPanel.IsUsingTopFilter Then
            Return {{"IS IN (",
                            Me.PanelRenreVo.TabuladoTalCual,
                            ")"
                        }.JoinLines
                        }
        Else
            Return New String() {}
        End If
    End Function

    ''' <summary>
    ''' Gathers, in order: the report's filters for this query, predicates propagated by other
    ''' panels, and the selection filters of panels allowed to propagate. Duplicates are left in,
    ''' and callers apply Distinct. The asserts require the panel to sit in a report and a sheet.
    ''' </summary>
    Public Function AditionalFilters() As List(Of String)
        NotExpectedException.Assert(Me.ParentReport IsNot Nothing, "Problema imprevisto.")
        NotExpectedException.Assert(Me.Sheet IsNot Nothing, "Problema imprevisto.")

        Dim filtros = New List(Of String)

        filtros.AddRange(Me.ParentReport.FiltersFor(Me.Consulta))

        filtros.AddRange(Me.AdditionalPredicates.Select(Function(p) p.RenreVoWithParentesisIfNeeded))

        filtros.AddRange(Me.PanelsThatSelectionAffectMe.SelectMany(Function(p) p.SelectionFilters))

        Return filtros
    End Function


    Private ReadOnly Property AdditionalPredicates As IEnumerable(Of PredicateBase)
        Get
            ' Takes predicates from every additional panel, including ones with
            ' AllowPropagateFilters off. Only predicates flagged to propagate and compatible with
            ' this query are kept.
            Return Me.AdditionalPanels _
                .SelectMany(Function(panel) panel.Predicates) _
                .Where(Function(predicate)
                           Return predicate.PropagateFilterToNextPanels AndAlso
       Me.Consulta.EsCompatibleCon(predicate)
                       End Function)
        End Get
    End Property


    Friend ReadOnly Property PanelsThatSelectionAffectMe As IEnumerable(Of DataPanel)
        Get
            ' Selections only flow from panels whose AllowPropagateFilters is set, which is
            ' narrower than the predicate source above.
            Return Me.AdditionalPanels.Where(Function(p) p.AllowPropagateFilters)
        End Get
    End Property

    ''' <summary>
    ''' Excluded panels are skipped. In any mode other than Full, every dependant is yielded. In
    ''' Full mode a panel counts if this one does not propagate, or if its selection is older. For
    ''' example, with A selected at t1 and B at t2 &gt; t1, A filters B but B does not filter A. A
    ''' panel without a selection reports MaxValue, so it never counts as older.
    ''' </summary>
    Private ReadOnly Iterator Property AdditionalPanels As IEnumerable(Of DataPanel)
        Get
            For Each panel In Me.DependantPanels
                If Not Me.IsIgnoringFiltersFrom(panel) Then
                    If Me.Sheet.PropagationMode <> PropagationMode.Full Then
                        Yield panel
                    ElseIf Not Me.AllowPropagateFilters Or panel.TimestampSeleccion < Me.TimestampSeleccion Then
                        Yield panel
                    End If
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Walks the report's panels in report order, keeping those on the same sheet that are visible
    ''' and can be shown together with this one. Full mode yields all of them. LeftToRight yields
    ''' only panels that come before this one. Any other mode yields none.
    ''' </summary>
    Public Iterator Function DependantPanels() As IEnumerable(Of DataPanel)
        Dim encontradoEstePanel As Boolean = False
        Dim panelesVisibles = Me.ParentReport.VisiblePanels.ToList
        For Each panel In Me.ParentReport.Panels
            If panel Is Me Then
                encontradoEstePanel = True
            ElseIf panel.Sheet Is Me.Sheet AndAlso panelesVisibles.Contains(panel) AndAlso Me.Sheet.CanBeVisibleAtSameTime(Me, panel) Then
                If Me.Sheet.PropagationMode = PropagationMode.Full Then
                    Yield panel
                ElseIf Me.Sheet.PropagationMode = PropagationMode.LeftToRight And Not encontradoEstePanel Then
                    Yield panel
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' A Memorizer lookup keyed on the report's seed string, with PanelRenreVo as the factory for a
    ''' missing key. Estado and ExecuteQuery both read through this cache.
    ''' </summary>
    Public Function RenreVo() As String
        Dim seed = Me.ParentReport?.RememberRenreVoSeed
        Return Me.MemRenreVo.GetOrAdd(seed.ToString,
                                       Function()
                                           Return Me.PanelRenreVo()
                                       End Function
                                       )
    End Function

    Private ReadOnly MemRenreVo As New Memorizer(Of String)

    Private ReadOnly Property Predicates As IEnumerable(Of PredicateBase)
        Get
            Return Me.Consulta?.Predicates.Predicados.EmptyIfNull
        End Get
    End Property

    ''' <summary>
    ''' Uses the memoized text, then lets the catalog strip the guids from it.
    ''' </summary>
    Public Function RenreVoSinGuids() As String
        Return Me.Catalogo.RemoveGuids(Me.RenreVo())
    End Function

    Private Function RenreVoWithAdditionalFilters() As String
        ' Filters are deduplicated and joined with a line break and AND before being handed to the
        ' query's text builder.
        Dim filtros = String.Join(vbCrLf & "AND ", Me.AditionalFilters().Distinct)
        Return Me.Consulta.RenreVoSinGuids(filtros)
    End Function

    ''' <summary>
    ''' Adds a header only for dashboard parameters whose names appear as variables in the text. For
    ''' example, if the dashboard defines A and B and the text uses only B, the header declares only
    ''' B. This method needs Dashboard.
    ''' </summary>
    Private Function PanelRenreVo() As String
        Dim sql = Me.RenreVoWithAdditionalFilters()
        Dim parameters = Me.Dashboard.Parameters.ToList
        If parameters.IsNullOrEmpty Then
            Return sql
        Else
            Dim variables = Me.Catalogo.SqlVariablesEn(sql).ToStringList
            parameters = parameters.Where(Function(p) variables.Contains(p.Key)).ToList
            Return parameters.AttachHeaderTo(sql)
        End If
    End Function

    Public ReadOnly Property VariablesUsed As IEnumerable(Of String)
        Get
            If Me.PanelQuery IsNot Nothing Then
                ' Rebuilds the text instead of using the memoized RenreVo, so the result reflects
                ' the current filters.
                Dim sql = Me.RenreVoWithAdditionalFilters()
                Return Me.Catalogo.SqlVariablesEn(sql)
            Else
                Return {}
            End If
        End Get
    End Property

    Public ReadOnly Property ParametersUsed As IEnumerable(Of Parameter)
        Get
            ' Variable names with no matching dashboard parameter, or a missing dashboard, are
            ' dropped.
            Return Me.VariablesUsed _
                .Select(Function(var) Me.Dashboard?.GetParameter(var)) _
                .SkipNulls
        End Get
    End Property

    Public ReadOnly Property TieneSeleccion As Boolean
        Get
            Return Not Me.Seleccion.IsNullOrEmpty
        End Get
    End Property

    Public ReadOnly Property IsExcelReplicationPanel As Boolean
        Get
            Return Me.ExcelReplicationColumn IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ExcelReplicationColumn As IQueryColumn
        Get
            ' Returns the first replication column, or Nothing when there is none or the panel has
            ' no query.
            Return Me.Columnas.EmptyIfNull.Where(Function(c) c.IsExcelReplicationColumn).FirstOrDefault()
        End Get
    End Property

    Public ReadOnly Property RowViewsSeleccionadas As IEnumerable(Of DataRowView)
        Get
            ' Matches rows through the default view, so its row-state filter decides which rows
            ' are candidates. The result is materialized into a list.
            Return Me.DataTable.DefaultView.Cast(Of Object).Select(Function(r) DirectCast(r, DataRowView)).Where(Function(r) Me.Seleccion.EstaSeleccionado(r.Row)).ToList
        End Get
    End Property

    ''' <summary>
    ''' When the rows stored with the selection have been detached, for example because the table
    ''' was replaced, the selection is matched again against the current table. At most the cap of
    ''' rows is taken. If the cap is reached the result is empty. For example, 40 or exactly 35
    ''' matches give nothing, while 34 matches are returned.
    ''' </summary>
    Public Property RowsSeleccionadas As IEnumerable(Of DataRow)
        Get
            If Not Me.TieneSeleccion Then
                Return {}
            ElseIf Me.Seleccion.DataRowsIniciales.First.RowState = DataRowState.Detached Then
                Dim filasActivas = Me.DataTable.Rows.
                    Cast(Of Object).
                    Select(Function(r) DirectCast(r, DataRow)).
                    Where(Function(r) Me.Seleccion.EstaSeleccionado(r)).
                    Take(NumeroMaximoDefilasSeleccionadasAlCambiarLaConsulta). 'Para no saturar la memoria con muchas filas
                    ToList
                If filasActivas.Count >= NumeroMaximoDefilasSeleccionadasAlCambiarLaConsulta Then
                    Return {}
                Else
                    Return filasActivas
                End If
            Else
                Return Me.Seleccion.DataRowsIniciales
            End If
        End Get
        Set(value As IEnumerable(Of DataRow))
            ' Nothing, an empty set, or every row of the table counts as no selection, and
            ' execution only reruns if a selection existed before. Otherwise other selections may
            ' be cleared, the timestamp is set only on the first selection so extending it keeps
            ' its age, and execution runs again.
            Dim tieneselecionAntes = Me.TieneSeleccion
            ' The value is enumerated for each Count call and again when the selection is built,
            ' so a lazy sequence is evaluated several times.
            If value Is Nothing OrElse value.Count = 0 OrElse (Me.DataTable IsNot Nothing AndAlso value.Count = Me.DataTable.Rows.Count) Then
                Me.Seleccion = Nothing
                If tieneselecionAntes Then
                    Me.CallParentExecute()
                End If
            Else
                If Me.NeedClearSelectionOnOtherPanels Then
                    Me.ClearSelectionOnOtherPanels()
                End If

                If Not tieneselecionAntes Then
                    Me.TimestampSeleccion = Date.Now
                End If

                Me.Seleccion = New FilasSeleccionadas(Me.Consulta, value)

                Me.CallParentExecute()
            End If
        End Set
    End Property


    Private Function NeedClearSelectionOnOtherPanels() As Boolean
        ' Holding Ctrl keeps the other panels' selections, which lets several panels be selected
        ' together in Full mode.
        Return Me.AllowPropagateFilters AndAlso Me.Sheet.PropagationMode = PropagationMode.Full AndAlso Not Me.IsCtrlKeyPressed
    End Function


    Private Function IsCtrlKeyPressed() As Boolean
        ' The simulation flag is Shared, so setting it affects every panel at once.
        Return Device.IsControlKeyDown OrElse SimulatingCtrlKeyPressed
    End Function

    Private Sub ClearSelectionOnOtherPanels()
        ' ClearSelection does not trigger execution. The single CallParentExecute in the
        ' RowsSeleccionadas setter covers both the cleared panels and this one.
        For Each p In Me.PanelsThatSelectionAffectMe
            p.ClearSelection()
        Next
    End Sub

#Disable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    ''' <summary>
    ''' Limpia la selección actual
    ''' </summary>
    ''' <remarks>No provoca la actualización de los paneles de detalle</remarks>
#Enable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    Friend Sub ClearSelection()
        ' The stored timestamp is not reset, but TimestampSeleccion reports MaxValue while there
        ' is no selection.
        Me.Seleccion = Nothing
        Me.ValoresSeleccionados = {}
    End Sub

    Private Seleccion As FilasSeleccionadas

    ''' <summary>
    ''' The value(s) selected in the panel, which will be used to decide whether other panels should show filtered data
    ''' </summary>
    ''' <remarks>There is no persistence of the items selected in the panel</remarks>
    Public Property ValoresSeleccionados As IEnumerable(Of Object)

    ''' <summary>
    ''' Propiedad usada para determinar que sección alguna sección de alguna cara fué seleccionada antes que otra sección
    ''' </summary>
    ''' <remarks>El valor tendrá siempre System.DateTime.MaxValue en el caso de que no haya alguna sección seleccionada</remarks>
    Friend Property TimestampSeleccion As Date
        Get
            ' MaxValue makes a panel without a selection compare as newest in the Full-mode
            ' ordering of AdditionalPanels.
            If Me.TieneSeleccion Then
                Return Me._TimestampSeleccion
            Else
                Return Date.MaxValue
            End If
        End Get
        Set(value As Date)
            Me._TimestampSeleccion = value
        End Set
    End Property

    ''' <summary>
    ''' Marca de tiempo del primer valor seleccionado
    ''' </summary>
    ''' <remarks>Inicialmente se asigna la fecha Date.MaxValue para marcar que no hay selección</remarks>
    Private _TimestampSeleccion As Date = Date.MaxValue
    ''' <summary>
    ''' This cap bounds RowsSeleccionadas when it matches again against a new table. Reaching the
    ''' cap drops the selection's rows.
    ''' </summary>
    Private Const NumeroMaximoDefilasSeleccionadasAlCambiarLaConsulta As Integer = 35
#End Region

#Region "Paneles Disponibles en el informe que no se usan en este panel para filtrar"
    Public Function PanelesHermanos() As IEnumerable(Of DataPanel)
        If Me.ParentReport Is Nothing Then
            Return {}
        Else
            ' Siblings come from the whole report and are not limited to this panel's sheet.
            Return Me.ParentReport.Panels.Where(Function(p) Not p Is Me).ToList
        End If
    End Function
#End Region

    Public Event QueryUpdated As EventHandler

    ''' <summary>
    ''' A placeholder for no data. Estado tests identity against it, and it is given the column
    ''' schema of the last real table.
    ''' </summary>
    Private ReadOnly EmptyDataTable As New System.Data.DataTable
    Private _DataTable As System.Data.DataTable = Me.EmptyDataTable
    Public Property DataTable As System.Data.DataTable
        Get
            Return Me._DataTable
        End Get
        Set(value As System.Data.DataTable)
            ' Assigning Nothing restores the placeholder. A real table copies its schema into the
            ' placeholder, applies the selection again to the new rows, and in manual-execution
            ' dashboards asks the dashboard to run the report's pending panels. In both cases the
            ' cached pivot is invalidated and QueryUpdated is raised.
            Me.IsDataObsolete = False
            If value Is Nothing Then
                Me._DataTable = Me.EmptyDataTable
            Else
                Me._DataTable = value
                EmptyDataTable.Columns.Clear()
                value.DataColumns.ForEach(Sub(col) EmptyDataTable.Columns.Add(col.ColumnName, col.DataType))
                ' The getter matches the selection against the new table, and the setter rebuilds
                ' or clears it. For example, a 3-row selection found among 50 new rows is rebuilt
                ' with 3 rows. If the new table has exactly those 3 rows, all rows are selected
                ' and the selection is cleared. A change here can call CallParentExecute.
                Me.RowsSeleccionadas = Me.RowsSeleccionadas
                If Me.IsInitialized AndAlso Not Me.Dashboard.ExecuteQueriesAutomatically AndAlso Not CurrentDomain.IsTesting Then
                    Me.Dashboard.ExecutePendingPanels(Me.ParentReport.Panels)
                End If
            End If
            Me.DataTablePivotadoActualizado = False
            RaiseEvent QueryUpdated(Me, EventArgs.Empty)
        End Set
    End Property

    Private _DataTablePivotado As New System.Data.DataTable
    Friend DataTablePivotadoActualizado As Boolean
    ''' <summary>
    ''' The result is cached until DataTablePivotadoActualizado is reset. It is rebuilt only when
    ''' the panel is Updated and has at most two enabled dimensions. With zero dimensions the pivot
    ''' has no key, and with one it pivots on that field, ascending unless Desc. Two dimensions need
    ''' exactly one indicator; with more, the previous table is kept while the flag is still set.
    ''' </summary>
    Public Function DataTablePivotado() As System.Data.DataTable
        Dim dimensiones = Me.Consulta.Columns.Dimensiones.Where(Function(c) c.IsEnabled).ToList
        If Not Me.DataTablePivotadoActualizado AndAlso Me.Estado = PanelState.Updated AndAlso dimensiones.Count <= 2 Then
            If dimensiones.Count = 0 Then
                Me._DataTablePivotado = Me.DataTable.PivotTable(String.Empty)
            Else
                Dim primeraDimension = dimensiones.FirstOrDefault
                Dim indicadores = Me.Consulta.Columns.Indicadores
                If dimensiones.Count = 1 Then
                    Me._DataTablePivotado = Me.DataTable.PivotTable(primeraDimension.FieldName, primeraDimension.ListOfValues, primeraDimension.ModoOrden <> OrderMode.Desc)
                ElseIf dimensiones.Count = 2 AndAlso indicadores.Count = 1 Then
                    Dim segundaDimension = dimensiones.ElementAt(1)
                    Me._DataTablePivotado = Me.DataTable.PivotTableFiltrando(segundaDimension.FieldName, primeraDimension.FieldName, indicadores.Single.FieldName, primeraDimension.ListOfValues, primeraDimension.ModoOrden <> OrderMode.Desc)
                End If
            End If
            Me.DataTablePivotadoActualizado = True
        End If
        Return Me._DataTablePivotado
    End Function

    Public ReadOnly Property DataTableActivo As System.Data.DataTable
        Get
            ' Pivot tables, and charts with swapped arguments on a single dimension, render from
            ' the pivoted table. Everything else uses the raw table.
            If Me.Type = PanelType.PivotTable Then
                Return Me.DataTablePivotado
            ElseIf Me.Type.EsGrafico AndAlso Me.Type.PermiteIntercambiarArgumentos AndAlso Me.Type.SentidoRealArgumentosIntercambiados(Me.ArgumentsSwapped) AndAlso Me.Consulta.Columns.Dimensiones.Count = 1 Then
                Return Me.DataTablePivotado
            Else
                Return Me.DataTable
            End If
        End Get
    End Property

    Private IsDataObsolete As Boolean = False 'Marca que los datos no se corresponden con la consulta del panel y por tanto no deberían usarse o guardarse

    Friend Sub ClearData()
        ' Marks the data obsolete so Estado reports Pending, empties the rows, and cancels the log
        ' of a run in progress.
        Me.IsDataObsolete = True
        If Me.DataTable.Rows.Count <> 0 Then
            Me.DataTable.Rows.Clear()
        End If
        If Me.UltimoLog IsNot Nothing AndAlso Me.UltimoLog.Ejecutando Then
            Me.UltimoLog.Cancelar()
        End If
    End Sub

    Public Property UltimoLog As LogQuery

    Private Sub UpdateQuery(sender As Object, e As EventArgs) Handles _Consulta.RequestUpdateEvent
        ' Notifications are ignored between BeginUpdate and EndUpdate, and EndUpdate runs once
        ' afterwards. Column Move notifications are also ignored. Removing the last column empties
        ' the rows before execution is requested.
        If Not Me._IsBeingUpdated Then
            If Not TypeOf e Is Specialized.NotifyCollectionChangedEventArgs OrElse CType(e, Specialized.NotifyCollectionChangedEventArgs).Action <> Specialized.NotifyCollectionChangedAction.Move Then
                If Me.Consulta.Columns.Count = 0 Then
                    Me.DataTable.Rows.Clear()
                End If
                Me.CallParentExecute()
            End If
        End If
    End Sub

#End Region

#Region "Methodos"

    ''' <summary>
    ''' Copies from p into this panel, after first moving p onto this panel's sheet. Every public
    ''' readable and writable property not excluded goes through its setter, so setter side effects
    ''' run during the copy, for example for DataTable, RowsSeleccionadas, NotFilteringPanels and
    ''' ArgumentsSwapped, in the order reflection returns them.
    ''' </summary>
    Public Sub CopyPanelProperties(p As DataPanel)
        p.Sheet = Me.Sheet

        For Each propertyInfo As Reflection.PropertyInfo In
                Me.GetType.GetProperties.Where(Function(prop) prop.CanWrite AndAlso prop.CanRead AndAlso
                                                        {"Sheet", "Consulta", "Query", "Guid", "ActualChartPalette"}.Contains(prop.Name) = False)
            propertyInfo.SetValue(Me, propertyInfo.GetValue(p))
        Next
        ' Assigning through Consulta can trigger execution when the sheet is visible.
        Me.Consulta = p.Consulta.Clone
    End Sub

    Public Sub ReejecutarConsulta()
        ' Marks the last log expired so Estado stops treating its data as current, then asks the
        ' report to force execution.
        Me.Expired = True
        Me.CallParentForceExecute()
    End Sub

#End Region

#Region "Código de panel"
    '-----------------------------------------------------------------------------------------------------
    'PANEL
    '-----------------------------------------------------------------------------------------------------

    Friend Function ImpideEjecuionEnPanelesDependientes() As Boolean
        ' True when this panel requires a selection and has none, which blocks every panel it
        ' affects.
        Return Me.IsSelectionRequired AndAlso Not Me.TieneSeleccion
    End Function

    Friend Function IsPendingForPreviousSelection() As Boolean
        ' Consults only panels allowed to propagate filters, the same set that feeds selection
        ' filters.
        Return Me.PanelsThatSelectionAffectMe.Any(Function(p) p.ImpideEjecuionEnPanelesDependientes)
    End Function

    Private Sub CallParentExecute()
        ' A no-op before initialization, so building or deserializing a panel does not start
        ' queries.
        If Me.IsInitialized Then
            Me.ParentReport.ExecutePendingPanels()
        End If
    End Sub

    Private Sub CallParentForceExecute()
        If Me.IsInitialized Then
            Me.ParentReport.ForceExecutePendingPanels()
        End If
    End Sub


    ''' <summary>
    ''' Fills the log, cancels the previous request of this panel, and builds an engine context from
    ''' dashboard settings (no grain expansion, no MaxRows and timeout 0 when there is no
    ''' dashboard). It then runs the memoized text with a select-top limit. Any exception, including
    ''' partial results, is stored in the log and Nothing is returned.
    ''' </summary>
    Private Function ExecuteQuery(log As LogQuery) As System.Data.DataTable
        log.SheetName = Me.Sheet.Name
        log.PanelName = Me.Name

        Me.RunningRequest?.Cancel()

        Try
            Dim context = Me.Catalogo.EngineContext()
            context.ParseOptions.AllowGrainExpansion = (Me.Dashboard?.AllowGrainExpansion).ByDefaultFalse
            context.MaxRows = Me.Dashboard?.MaxRows
            context.Timeout = If(Me.Dashboard?.Timeout, 0)
            Dim renreVoTexto = Me.RenreVo()

            ' Estado later compares this stored text with the current RenreVo to detect results
            ' that no longer match the filters.
            log.OriginalRenreVo = renreVoTexto

            Dim queryStatement = renreVoTexto.ToQueryStatement
            If Me.Name.IsNullOrEmpty Then
                queryStatement.Description = Language.Literals.PanelQuery
            Else
                queryStatement.Description = Language.Literals.PanelQuery & " " & Me.Name.Entreparentesis
            End If
            queryStatement = queryStatement.AddSelectTop(context, False)
            Dim request = New QueryExecutionAction(Me.Catalogo, queryStatement)
            Me.RunningRequest = request

            ' Every request is appended to this public list, so it grows by one per execution.
            Me.RenreVoRequests.Add(request)
            log.RenreVoExecutionRequest = request

            Dim dt = Me.Catalogo.ExecuteQuery(request, context)

            If dt.HasPartialResults Then
                ' Hitting the row limit raises a SydadexException. The table is discarded, Estado
                ' becomes UpdatedWithErrors, and the message surfaces through TextoAdvertencia
                ' rather than TextoError.
                Throw New SydadexException({String.Format(Literals.MaximumNumberOfRecordsReachedParenthesesParameterRecords, context.MaxRows), String.Format(Literals.TheMaximumNumberOfRecordsCanBeIncreasedInTheDocumentPropertiesIfNecessary, Language.Literals.MaximumNumberOfRecords)}.JoinSpace)
            End If

            Return dt

        Catch ex As Exception
            log.Exception = ex
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Nothing happens when changes are not allowed or the item is a folder. Filter items become
    ''' predicates, and every other item becomes a column.
    ''' </summary>
    Public Sub AddIntoQuery(o As ICommonBusinessItem)
        If Me.AllowChangesOnQuery AndAlso Not o.EsCarpeta Then
            If o.EsFiltro Then
                Me.AddFilterIntoQuery(Predicate.CreatePredicate(o))
            Else
                Me.Columnas.AddColumna(o)
                Me.OnNewColumnAdded()
            End If
        End If
    End Sub


    ''' <summary>
    ''' This path does not consult AllowChangesOnQuery.
    ''' </summary>
    Public Sub AddColumnAndFilterIntoQuery(objf As ObjetoFiltrado)
        Me.Columnas.AddColumna(objf.Objeto)
        Me.OnNewColumnAdded()
        Me.AddFilterIntoQuery(Predicate.CreatePredicate(objf))
    End Sub

    Public Sub AddFilterIntoQuery(p As PredicateBase)
        p.Delete()
        DirectCast(Me.Consulta.Predicates.Predicados, PredicateCollection).AddPredicate(p)
    End Sub

    Public Sub AddFunctionIntoQuery(bi As ICommonBusinessItem, op As CustomSqlFunctions)
        Me.Columnas.AddColumna(bi, op)
        Me.OnNewColumnAdded()
    End Sub

    Public Sub AddExpressionIntoQuery(exp As IExpression)
        Me.Columnas.AddColumna(exp)
        Me.OnNewColumnAdded()
    End Sub

    Private Sub OnNewColumnAdded()
        ' A plain Table whose first and only column is a hierarchical dimension is switched to
        ' HierarchicalTable. Other types are left alone.
        If Me.Columnas.Count = 1 AndAlso Me.Columnas.Single.IsHierarchicalDimension AndAlso Me.Type = PanelType.Table Then
            Me.Type = PanelType.HierarchicalTable
        End If
    End Sub


    ''' <summary>
    ''' Yields one predicate per selection text, bound to the dashboard's parameters, and yields
    ''' nothing when there is no selection.
    ''' </summary>
    Friend Iterator Function SelectionToPredicates() As IEnumerable(Of PredicateSelectedRow)
        If Me.TieneSeleccion Then
            For Each q In Me.Seleccion.RenreVo
                Yield New PredicateSelectedRow(q, Me.Catalogo) With {
                    .ParameterDependent = Me.Dashboard
                        }
            Next
        End If
    End Function


    Friend Shared SimulatingCtrlKeyPressed As Boolean

    Public ReadOnly RenreVoRequests As New List(Of ExecutionAction)

    Public Function Duplicar() As DataPanel
        ' The copy comes from a serialization round trip. _IsInitialized is set only after the
        ' query is assigned, so the Consulta setter does not start execution through
        ' CallParentExecute on the copy before it is added to the sheet.
        Dim panel = Me.SydadexSerialize.SydadexDeserialize(Of DataPanel)()

        panel.Sheet = Me.Sheet
        panel.Consulta = Me.Consulta.Clone
        panel._IsInitialized = True

        Me.Sheet.AddPanel(panel)
        Return panel
    End Function

    Public Sub Eliminar()
        Me.Sheet.RemovePanel(Me)
    End Sub


    Public Property Expired As Boolean
        Get
            ' Without a log the panel is not expired.
            Return Me.UltimoLog IsNot Nothing AndAlso Me.UltimoLog.Expired
        End Get
        Set(value As Boolean)
            If Me.UltimoLog IsNot Nothing Then
                Me.UltimoLog.Expired = True
            End If
        End Set
    End Property


#End Region

#Region "Data Input"

#Disable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    ''' <summary>
    ''' Indica si los nuevos registros pueden ser borrados desde la interfaz 
    ''' </summary>
#Enable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    Private _DataInputAdmiteEliminar As Boolean

    Public Property DataInputAllowDelete As Boolean Implements IPanel.DataInputAllowDelete
        Get
            Return Me._DataInputAdmiteEliminar
        End Get
        Set(ValueT As Boolean)
            Me._DataInputAdmiteEliminar = ValueT
        End Set
    End Property

    ''' <summary>
    ''' Indica si se pueden agregar nuevos valores desde la tabla
    ''' </summary>
    Private _DataInputAdmiteInsertar As Boolean

    Public Property DataInputAllowInsert As Boolean Implements IPanel.DataInputAllowInsert
        Get
            Return Me._DataInputAdmiteInsertar
        End Get
        Set(ValueT As Boolean)
            Me._DataInputAdmiteInsertar = ValueT
        End Set
    End Property

    ''' <summary>
    ''' Acción que se ejecuta al menos una vez por cada fila modificada
    ''' </summary>
    Private _DataInputAccionDeNegocioParaRows As String

    Public Property DataInputBussinessActionForRows As String Implements IPanel.DataInputBussinessActionForRows
        Get
            Return Me._DataInputAccionDeNegocioParaRows
        End Get
        Set(ValueT As String)
            Me._DataInputAccionDeNegocioParaRows = ValueT
        End Set
    End Property

    Private _DataInputAccionDeNegocioAlPrincipio As String

    Public Property DataInputBussinessActionAtBeginning As String Implements IPanel.DataInputBussinessActionAtBeginning
        Get
            Return Me._DataInputAccionDeNegocioAlPrincipio
        End Get
        Set(ValueT As String)
            Me._DataInputAccionDeNegocioAlPrincipio = ValueT
        End Set
    End Property

    Private _DataInputAccionDeNegocioAlFinal As String

    Public Property DataInputBussinessActionAtEnd As String Implements IPanel.DataInputBussinessActionAtEnd
        Get
            Return Me._DataInputAccionDeNegocioAlFinal
        End Get
        Set(ValueT As String)
            Me._DataInputAccionDeNegocioAlFinal = ValueT
        End Set
    End Property


    Public ReadOnly Property EsPanelDataInput As Boolean
        Get
            ' A panel is data input only when the dashboard allows it and at least one column has
            ' a non-zero DataInputType. This property needs Dashboard.
            Return Me.DashboardAllowDataInput AndAlso Me.DataInputColumnas.Count <> 0
        End Get
    End Property

    Public Function DataInputColumnas() As IEnumerable(Of IQueryColumn)
        Return Me.Columnas.Where(Function(c) c.DataInputType <> 0)
    End Function

    Public ReadOnly Property DashboardAllowDataInput As Boolean
        Get
            Return Me.Dashboard.AllowDataInput
        End Get
    End Property

#End Region

#Region "DrillDown"
#Disable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    ''' <summary>
    ''' Mostrar u ocultar los elementos del panel para ejecutar el drilldown
    ''' </summary>
#Enable Warning BC42301 ' Solo se tienen en cuenta los comentarios XML de nivel superior junto a las declaraciones del lenguaje aplicable.
    Private _ShowNavigation As Boolean
    Public Property ShowNavigation As Boolean Implements IPanel.ShowNavigation
        Get
            Return Me._ShowNavigation
        End Get
        Set(b As Boolean)
            Me._ShowNavigation = b
        End Set
    End Property


    Private _CurrentDrillItemGuid As String
    Public Property CurrentDrillItem As DrillItem
        Get
            ' Only the Guid is stored, and each read resolves it against DrillItems.AllItems. An
            ' unknown Guid reads as Nothing.
            Return Me.FindDrillItem(Me._CurrentDrillItemGuid)
        End Get
        Set(value As DrillItem)
            Me._CurrentDrillItemGuid = value?.Guid
        End Set
    End Property

    Public Property CurrentDrillItemGuid As String Implements IPanel.CurrentDrillItemGuid
        Get
            ' Returns the Guid only if it still resolves to an item, so a stored Guid with no
            ' match reads back as Nothing.
            Return Me.CurrentDrillItem?.Guid
        End Get
        Set(value As String)
            Me._CurrentDrillItemGuid = value
        End Set
    End Property

    Public Function FindDrillItem(guid As String) As DrillItem
        Return DirectCast(Me.DrillItems.AllItems.FirstOrDefault(Function(d) d.Guid = guid), DrillItem)
    End Function

    Public Sub ApplyDrillItem(drillItem As DrillItem)
        Dim options = DrillItemApplyOptions.CreateDrillStart(drillItem)
        Me.ApplyDrillDownItem(options)
    End Sub

    Public Sub DrillDownTo(drillItem As DrillItem)
        Dim options = DrillItemApplyOptions.CreateDrillDownTo(drillItem, Me)
        Me.ApplyDrillDownItem(options)
    End Sub

    Public Sub DrillAcrossTo(drillItem As DrillItem)
        Dim options = DrillItemApplyOptions.CreateDrillAcross(drillItem, Me)
        Me.ApplyDrillDownItem(options)
    End Sub

    Public Sub DrillUpFrom(drillDown As DrillItem)
        Me.ApplyDrillDownItem(DrillItemApplyOptions.CreateDrillUpFrom(drillDown, Me))
    End Sub

    ''' <summary>
    ''' The changes are wrapped in BeginUpdate/EndUpdate so the query's update events do not each
    ''' trigger a run. Dimension items move the current item, back to the parent on drill up.
    ''' Filters are shown when predicates remain, and EndUpdate runs execution once.
    ''' </summary>
    Private Sub ApplyDrillDownItem(options As DrillItemApplyOptions)
        Me.BeginUpdate()
        If options.DrillItem.Type = DrillItemTypes.Dimensions Then
            If options.DrillMode = DrillMode.DrillUp Then
                Me.CurrentDrillItem = options.ParentItem
            Else
                Me.CurrentDrillItem = options.DrillItem
            End If
        End If
        Me.Consulta.ApplyDrillDownItem(options)
        Me.ShowFilters = Not Me.Consulta.Predicates.IsNullOrEmpty
        Me.EndUpdate()
    End Sub

    Private Sub BeginUpdate()
        Me._IsBeingUpdated = True
    End Sub

    Private Sub EndUpdate()
        Me._IsBeingUpdated = False
        Me.CallParentExecute()
    End Sub

#End Region

#Region "Log"

    Public ReadOnly LogDataInput As New System.Text.StringBuilder

#End Region

#Region "Métodos del Data Input"

    ''' <summary>
    ''' Row values fill the placeholders in the per-row action, and each statement runs on the
    ''' context connection. AcceptChanges applies to the copy produced by GetChanges, not to the
    ''' panel's table. An exception stops the loop, and the rows already processed have been
    ''' executed.
    ''' </summary>
    Private Sub EjecutarAccionesDeNegocioParaRows(dtCambios As System.Data.DataTable, context As EngineContext, log As System.Text.StringBuilder)
        For Each row As DataRow In dtCambios.Rows
            Dim c As IDataSource = context.Connection
            Dim sql = row.ToExpressionDictionary.ApplyValues(Me.DataInputBussinessActionForRows)
            log.AppendLine(sql)
            log.AppendLine()
            c.ExecuteNonQuery(sql)
            row.AcceptChanges()
            log.AppendLine()
            log.AppendLine()
            log.AppendLine()
        Next
        log.AppendLine(Literals.EachRowActionExecutedSuccessfully)
    End Sub

    Private Sub EjecutarAccionDeNegocioAlPrincipio(context As EngineContext, log As System.Text.StringBuilder)
        context.Connection.ExecuteNonQuery(Me.DataInputBussinessActionAtBeginning)
        log.AppendLine(Literals.InitialActionExecutedSuccessfully)
    End Sub

    Private Sub EjecutarAccionDeNegocioAlFinal(context As EngineContext, log As System.Text.StringBuilder)
        context.Connection.ExecuteNonQuery(Me.DataInputBussinessActionAtEnd)
        log.AppendLine(Literals.EndActionExecutedSuccessfully)
    End Sub

    Public Sub DescartarCambios()
        ' Reverts every pending edit, insert and delete in the panel's table.
        Me.DataTable.RejectChanges()
    End Sub

    Public Function TieneQueEjecutarse() As Boolean
        ' Requires a defined query, a visible panel, Pending state and automatic execution.
        ' Reading Estado can raise EstadoCambiado.
        Return Me.ConsultaBienDefinida AndAlso Me.IsVisible AndAlso Me.Estado = PanelState.Pending AndAlso Me.Dashboard.ExecuteQueriesAutomatically
    End Function

    Private _IsBeingUpdated As Boolean = False

    ''' <summary>
    ''' Runs the optional start, per-row and end actions in that order on the active data source. A
    ''' SydadexException is kept as is, and any other exception is wrapped. On failure the error is
    ''' shown with the action log. On success the query runs again, which replaces the edited table.
    ''' The log is appended to LogDataInput in both cases.
    ''' </summary>
    Public Async Function AceptarCambiosAsync() As Task
        Dim cambios = Me.DataTable.GetChanges
        If cambios IsNot Nothing Then
            Dim log = New System.Text.StringBuilder
            Dim context = New EngineContext With {
                .Connection = Me.Dashboard.DataSourceActivo
                    }
            Dim ex As Exception = Nothing
            Try
                If Not Me.DataInputBussinessActionAtBeginning.IsNullOrEmpty Then
                    Me.EjecutarAccionDeNegocioAlPrincipio(context, log)
                End If

                If Not Me.DataInputBussinessActionForRows.IsNullOrEmpty Then
                    Me.EjecutarAccionesDeNegocioParaRows(cambios, context, log)
                End If

                If Not Me.DataInputBussinessActionAtEnd.IsNullOrEmpty Then
                    Me.EjecutarAccionDeNegocioAlFinal(context, log)
                End If

            Catch ex1 As SydadexException
                ex = ex1
            Catch ex1 As Exception
                ex = New SydadexException(String.Format(Language.Literals.ErrorInsertingDataColonParameterParameter, ex1.Message), ex1, False)
            End Try
            If ex IsNot Nothing Then
                UserInteraction.Box(ex, log.ToString)
            Else
                Await Me.ExcuteAsync()
                UserInteraction.Box(Language.Literals.ActionExecutedSuccessfully)
            End If

            Me.LogDataInput.AppendLine(Language.Literals.TitleBetweenHyphensExecutionUpperCase)
            Me.LogDataInput.AppendLine(log.ToString)
        Else
            UserInteraction.BoxWarning(Language.Literals.NoChangesDetected)
        End If
    End Function


    Private RunningRequest As ExecutionAction

    ''' <summary>
    ''' Skips the run when an upstream required selection is missing. The new log becomes current
    ''' and the table is reset to the placeholder, so Estado reflects the new run. When a run
    ''' started earlier finishes after a newer one has begun, its result is not assigned.
    ''' </summary>
    Public Async Function ExcuteAsync() As Task
        If Not Me.IsPendingForPreviousSelection Then
            Dim log = New LogQuery
            Me.UltimoLog = log
            ' Resetting to Nothing goes through the DataTable setter. It keeps the selection as it
            ' is, invalidates the pivot and raises QueryUpdated.
            Me.DataTable = Nothing
            Dim dt As System.Data.DataTable = Nothing
            If Me.Dashboard.ExecuteQueriesInBackgroundThread Then
                Await Task.Run(Sub() dt = Me.ExecuteQuery(log))
            Else
                dt = Me.ExecuteQuery(log)
            End If
            If Me.UltimoLog Is log Then 'Necesario para evitar asignar el resultado de una consulta que tardó más de lo normal y ya fué reemplazada por otra mas actualizada
                Me.DataTable = dt
            End If

        End If
    End Function

#End Region


End Class
