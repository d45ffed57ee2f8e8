''' <summary>
''' Broad visualization families, from tables and charts to selectors and schedulers.
''' </summary>
Public Enum PanelSuperType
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
