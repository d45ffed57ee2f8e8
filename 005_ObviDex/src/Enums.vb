''' <summary>
''' Enumerations for panel visualization kinds and pivot table totals placement. PanelType starts
''' with Undefined, so an unset PanelType value is Undefined.
''' </summary>
Public Enum PanelType
    Undefined
    Table
    DynamicTable
    PivotTable
    HierarchicalTable
    CardView
    Bars
    BarsStacked
    BarsFullStacked
    BarsHorizontal
    BarsHorizontalStacked
    BarsHorizontalFullStacked
    Areas
    AreasStacked
    AreasFullStacked
    AreasCorved
    AreasCorvedStacked
    AreasCorvedFullStacked
    AreasStep
    Line
    LineCorved
    LinePoints
    LineStep
    Pie
    Donut
    NestedDonut
    PointsXY
    Bubble
    GaugeLeft
    GaugeRight
    GaugeSemiCircle
    GaugeFullCircle
    GaugeCar
    Funnel
    Stock
    CandleStick
    MapCircular
    MapColorized
    DateSelector
    Scheduler
    TreeMap
End Enum
''' <summary>
''' Totals placement is split into a column enum with two choices and a row enum with three, InRow
''' being the extra one.
''' </summary>
Public Enum PivotTableColumnTotalsLocation
    Left
    Right
End Enum
Public Enum PivotTableRowTotalsLocation
    Top
    Bottom
    InRow
End Enum
