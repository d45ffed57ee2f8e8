' Describes a panel on a report sheet as a flat set of settings tagged PANEL for the Sydadex
' serializer. It holds identity, the owning sheet, the query that feeds it, drill state and
' filtering switches, then option groups for tables, pivots, charts, gauges, maps, range charts,
' data input and the scheduler. Members marked NoSerialize are kept out of the written form.
' Several others are written only when they differ from their declared default.
Imports Sydadex.Sql

<SDL("PANEL")>
Public Interface IPanel

    Property Guid As String

    Property Name As String

    ''' <summary>
    ''' Read-only and not serialized, so its value comes from the implementing class at run time
    ''' rather than from stored data.
    ''' </summary>
    <NoSerialize>
    ReadOnly Property NameNotNull As String

    ''' <summary>
    ''' Back-reference to the sheet that holds this panel; it is excluded from serialization, as
    ''' ISheet's own Report link is.
    ''' </summary>
    <NoSerialize>
    Property Sheet As ISheet

    Property FontProperties As IFontProperties
    Property PanelQuery As IQuery
    Property Type As PanelType
    <DefaultValue(False), DontSerializeDefaultValue>
    Property ShowNavigation As Boolean

    ''' <summary>
    ''' The chosen drill item is tracked by its guid in CurrentDrillItemGuid rather than by a
    ''' reference into this list.
    ''' </summary>
    Property DrillItems As IEnumerable(Of IDrillItem)

    <DontSerializeDefaultValue>
    Property CurrentDrillItemGuid As String

    Property LockQuery As Boolean
    Property ShowFilters As Boolean

    Property AllowMoveColumns As Boolean

    Property IsSelectionRequired As Boolean

    Property GridFormat As String
    Property DynamicGridFormat As String

    Property AllowPropagateFilters As Boolean

    ''' <summary>
    ''' Left out when empty or at its default, so an absent list and an empty one are written the
    ''' same way.
    ''' </summary>
    <DontSerializeEmpty, DontSerializeDefaultValue>
    Property NotFilteringPanels As IEnumerable(Of String)

    Property TableOptions As TableOptions

    Property TableCellMerge As Boolean

    Property ShowGroupbox As Boolean

    ''' <summary>
    ''' Written only when it differs from Bottom. The pivot options below follow the same rule, with
    ''' defaults Right, InRow, column grand totals on, column totals off, and row totals and row
    ''' grand totals on.
    ''' </summary>
    <DefaultValue(TableTotalSummaryLocation.Bottom), DontSerializeDefaultValue>
    Property TableTotalSummaryLocation As TableTotalSummaryLocation

    Property ShowHeaders As Boolean
    '////////////////////PIVOT
    Property ShowRowHeaders As Boolean


    <DefaultValue(PivotTableColumnTotalsLocation.Right), DontSerializeDefaultValue>
    Property PivotTableColumnTotalsLocation As PivotTableColumnTotalsLocation

    <DefaultValue(PivotTableRowTotalsLocation.InRow), DontSerializeDefaultValue>
    Property PivotTableRowTotalsLocation As PivotTableRowTotalsLocation

    <DefaultValue(True), DontSerializeDefaultValue>
    Property PivotTableShowColumnGrandTotals As Boolean

    <DefaultValue(False), DontSerializeDefaultValue>
    Property PivotTableShowColumnTotals As Boolean

    <DefaultValue(True), DontSerializeDefaultValue>
    Property PivotTableShowRowGrandTotals As Boolean

    <DefaultValue(True), DontSerializeDefaultValue>
    Property PivotTableShowRowTotals As Boolean

    '////////////////////CHARTS
    Property ChartOptions As ChartOptions

    '////////////////////GAUGES

    Property GaugeMaxValue As Double
    Property GaugeMinValue As Double
    Property GaugeStyleType As GaugeStyleTypes
    Property GaugeFlipColors As Boolean

    '////////////////////MAPS

    Property MapShowScale As Boolean
    Property MapShowNavigationControls As Boolean
    Property MapShowCoordinates As Boolean

    ''' <summary>
    ''' Nullable, unlike the plain Double gauge bounds, so either end of the map shape range can be
    ''' left unset.
    ''' </summary>
    Property MapShapeMaxValue As Double?
    Property MapShapeMinValue As Double?
    Property MapShapeNumSteps As Integer
    Property MapShapeNumColors As Integer
    Property MapCircleCalculateSizeFromIndicator As Boolean

    '//////////////////////RANGE CHART
    ''' <summary>
    ''' Indicates if the table is displayed as a regular table
    ''' or as a range chart.
    ''' </summary>
    Property RangeChartType As RangeChartType

    '//////////////////////DATA INPUT
    Property DataInputAllowInsert As Boolean
    Property DataInputAllowDelete As Boolean
    Property DataInputBussinessActionForRows As String
    Property DataInputBussinessActionAtBeginning As String
    Property DataInputBussinessActionAtEnd As String

    '//////////////////////SCHEDULER
    Property SchedulerProperties As ISchedulerProperties

End Interface
