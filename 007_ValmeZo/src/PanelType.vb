Imports Sydadex.Sql

''' <summary>
''' Specific panel kinds, numbered implicitly in declaration order from Undefined = 0 to TreeMap =
''' 39, so inserting a member renumbers every later one. The numbers do not match PanelSuperType:
''' Line is 19 here but 4 there, so values cannot be cast from one enum to the other.
''' </summary>
<Serializable> Public Enum PanelType
    Undefined

    [Table]
    [DynamicTable]
    [PivotTable]
    [HierarchicalTable]
    [CardView]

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
