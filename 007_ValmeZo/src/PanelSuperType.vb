Imports Sydadex.Sql

''' <summary>
''' Broad panel categories, numbered 0 (Undefined) to 12 (Scheduler) in declaration order.
''' </summary>
<Serializable> Public Enum PanelSuperType
    Undefined
    Table
    Bar
    Area
    Line
    Pie
    PointsXY
    Gauge
    Funnel
    Stock
    Map
    Selector
    Scheduler
End Enum
