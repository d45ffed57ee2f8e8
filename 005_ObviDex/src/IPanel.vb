' Declares the contract for one panel: its query, its visualization type and whether the query is
' locked, followed by groups of settings for tables, charts, gauges, maps, range charts and data
' input. Type, a PanelType value, picks the visualization. PanelState, declared after the
' interface, lists the states a panel can be in, from pending through executing to updated with or
' without errors.
Imports ValmeZo
<SDL("PANEL")>
Public Interface IPanel
    Inherits ICommonPanel

    Property PanelQuery As IQuery
    Property Type As PanelType
    Property LockQuery As Boolean

#Region "Table Properties"
    Property ShowFilters As Boolean
    Property AllowMoveColumns As Boolean
    Property GridFormat As String
    Property DynamicGridFormat As String
    Property AllowSorting As Boolean
    Property AllowFilterResult As Boolean
    Property TableCellMerge As Boolean
    Property ShowVerticalLines As Boolean
    Property ShowHoritzontalLines As Boolean
    Property ShowZebraStripes As Boolean
    Property ShowGroupbox As Boolean
    Property ShowTotals As Boolean
    Property ShowHeaders As Boolean
    Property ShowRowHeaders As Boolean
    Property AdjustWidth As Boolean
    Property ShowSearchPanel As Boolean
    Property AllowHorizontalNavigation As Boolean
    Property AllowVerticalNavigation As Boolean
#End Region

#Region "Chart Properties"
    Property ArgumentsSwapped As Boolean
    Property ShowLabels As Boolean
    Property ShowLegend As Boolean
    Property AnimateChart As Boolean
    Property ShowMarkers As Boolean
    Property ShowCrosshairLines As Boolean

    Property ChartPalete As ChartPalette
#End Region

#Region "Gauge Properties"
    Property AlwaysShowZero As Boolean

    Property GaugeMaxValue As Double
    Property GaugeMinValue As Double

    ''' <summary>
    ''' GaugeStyleType holds a System.Type rather than an enum value.
    ''' </summary>
    Property GaugeStyleType As Type
    Property GaugeFlipColors As Boolean
#End Region

#Region "Map Properties"
    Property MapShowScale As Boolean
    Property MapShowNavigationControls As Boolean
    Property MapShowCoordinates As Boolean
    ''' <summary>
    ''' These map bounds are nullable, unlike the gauge bounds, so a shape range can be left unset.
    ''' </summary>
    Property MapShapeMaxValue As Double?
    Property MapShapeMinValue As Double?
    Property MapShapeNumSteps As Integer
    Property MapShapeNumColors As Integer
#End Region

#Region "Special Properties"
    Property RangeChartType As RangeChartType
#End Region

#Region "DataInput Properties"
    Property DataInputAllowInsert As Boolean
    Property DataInputAllowDelete As Boolean
    ''' <summary>
    ''' The business action settings are strings, one applied to rows and two applied at the
    ''' beginning and end of data input.
    ''' </summary>
    Property DataInputBussinessActionForRows As String
    Property DataInputBussinessActionAtBeginning As String
    Property DataInputBussinessActionAtEnd As String
#End Region

End Interface
''' <summary>
''' Undefined is member zero, so it is the value of an unset PanelState.
''' </summary>
Public Enum PanelState
    Undefined
    Pending
    PendingSelection
    Executing
    Updated
    UpdatedWithErrors
End Enum
