' Classifies PanelType values. SuperType groups each panel type into a PanelSuperType, and most
' predicates here ask it, so they throw NotImplementedException for any panel type that SuperType
' does not list. DefaultPanelType goes the other way and picks one representative per supertype.
' For each supertype it lists, the chosen type's SuperType is that same supertype again.
' FormaVelocimetro and SentidoRealArgumentosIntercambiados work on the panel type itself.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDePanelType
    <Extension> Public Function EsVelocimetro(tipo As PanelType) As Boolean
        Return tipo.SuperType = PanelSuperType.Gauge
    End Function

    <Extension> Public Function EsTabla(tipo As PanelType) As Boolean
        Return tipo.SuperType = PanelSuperType.Table
    End Function

    <Extension> Public Function EsGrafico(tipo As PanelType) As Boolean
        ' Charts are area, bar, line, pie, scatter, funnel and stock. Gauges, tables, maps,
        ' selectors and schedulers are not.
        Return {PanelSuperType.Area, PanelSuperType.Bar, PanelSuperType.Line, PanelSuperType.Pie, PanelSuperType.PointsXY, PanelSuperType.Funnel, PanelSuperType.Stock}.Contains(tipo.SuperType)
    End Function

    <Extension> Public Function EsDeDispersion(tipo As PanelType) As Boolean
        ' This compares values directly rather than through SuperType, as EsDeStock does, so
        ' neither of them throws on panel types that SuperType does not list.
        Return tipo = PanelType.PointsXY Or tipo = PanelType.Bubble
    End Function

    <Extension> Public Function EsDeStock(tipo As PanelType) As Boolean
        Return tipo = PanelType.Stock Or tipo = PanelType.CandleStick
    End Function

    <Extension> Public Function EsMapa(tipo As PanelType) As Boolean
        Return tipo.SuperType = PanelSuperType.Map
    End Function

    <Extension> Public Function PermiteIntercambiarArgumentos(tipo As PanelType) As Boolean
        ' Scatter and stock panels (PointsXY, Bubble, Stock, CandleStick) do not allow swapping.
        ' Every other supertype does, tables and gauges included.
        Return tipo.SuperType <> PanelSuperType.PointsXY AndAlso tipo.SuperType <> PanelSuperType.Stock
    End Function

    <Extension> Public Function EsDeEjes(tipo As PanelType) As Boolean
        ' Axis charts only. Unlike EsGrafico, this excludes scatter, stock, pie and funnel.
        Return {PanelSuperType.Area, PanelSuperType.Bar, PanelSuperType.Line}.Contains(tipo.SuperType)
    End Function

    <Extension> Public Function SentidoRealArgumentosIntercambiados(tipo As PanelType, argumentosIntercambiados As Boolean) As Boolean
        ' Funnel reverses the flag. A stored False means the arguments are effectively swapped,
        ' and True means they are not. Every other type keeps the flag as given.
        If tipo = PanelType.Funnel Then
            Return Not argumentosIntercambiados
        End If
        Return argumentosIntercambiados
    End Function

    <Extension> Public Function FormaVelocimetro(tipo As PanelType) As AngulosVelocimetro
        Select Case tipo
            Case PanelType.GaugeLeft : Return AngulosVelocimetro.AngulosCuartoIzquierda
            Case PanelType.GaugeRight : Return AngulosVelocimetro.AngulosCuartoDerecha
            Case PanelType.GaugeSemiCircle : Return AngulosVelocimetro.AngulosSemicircular
            Case PanelType.GaugeFullCircle : Return AngulosVelocimetro.AngulosCircular
            Case PanelType.GaugeCar : Return AngulosVelocimetro.AngulosCoche
            ' Non-gauge panel types also get the circular shape.
            Case Else : Return AngulosVelocimetro.AngulosCircular
        End Select
    End Function

    <Extension> Public Function SuperType(tipo As PanelType) As PanelSuperType
        Select Case tipo
            ' Table covers every table-like view, including pivot, hierarchical and card views.
            Case PanelType.Table, PanelType.DynamicTable, PanelType.CardView, PanelType.PivotTable, PanelType.HierarchicalTable : Return PanelSuperType.Table
            Case PanelType.Bars, PanelType.BarsStacked, PanelType.BarsFullStacked, PanelType.BarsHorizontal, PanelType.BarsHorizontalFullStacked, PanelType.BarsHorizontalStacked : Return PanelSuperType.Bar
            Case PanelType.Line, PanelType.LineCorved, PanelType.LineStep : Return PanelSuperType.Line
            Case PanelType.Areas, PanelType.AreasStacked, PanelType.AreasFullStacked, PanelType.AreasCorved, PanelType.AreasCorvedStacked, PanelType.AreasCorvedFullStacked, PanelType.AreasStep : Return PanelSuperType.Area

            Case PanelType.Pie, PanelType.Donut, PanelType.NestedDonut : Return PanelSuperType.Pie

            Case PanelType.PointsXY, PanelType.Bubble : Return PanelSuperType.PointsXY

            Case PanelType.GaugeLeft, PanelType.GaugeRight, PanelType.GaugeSemiCircle, PanelType.GaugeFullCircle, PanelType.GaugeCar : Return PanelSuperType.Gauge

            Case PanelType.Funnel : Return PanelSuperType.Funnel
            Case PanelType.Stock, PanelType.CandleStick : Return PanelSuperType.Stock

            Case PanelType.MapCircular, PanelType.MapColorized, PanelType.TreeMap : Return PanelSuperType.Map

            Case PanelType.DateSelector : Return PanelSuperType.Selector
            Case PanelType.Scheduler : Return PanelSuperType.Scheduler

            Case PanelType.Undefined : Return PanelSuperType.Undefined

            ' A panel type not listed throws rather than being given a group.
            Case Else : Throw New NotImplementedException
        End Select
    End Function

    <Extension> Public Function DefaultPanelType(superTipo As PanelSuperType) As PanelType
        Select Case superTipo
            Case PanelSuperType.Area : Return PanelType.Areas
            Case PanelSuperType.Bar : Return PanelType.Bars
            Case PanelSuperType.Gauge : Return PanelType.GaugeCar
            Case PanelSuperType.Line : Return PanelType.Line
            Case PanelSuperType.Pie : Return PanelType.Pie
            Case PanelSuperType.PointsXY : Return PanelType.PointsXY
            Case PanelSuperType.Table : Return PanelType.Table
            Case PanelSuperType.Funnel : Return PanelType.Funnel
            Case PanelSuperType.Stock : Return PanelType.Stock
            Case PanelSuperType.Map : Return PanelType.MapCircular
            Case PanelSuperType.Selector : Return PanelType.DateSelector
            Case PanelSuperType.Scheduler : Return PanelType.Scheduler
            Case PanelSuperType.Undefined : Return PanelType.Undefined
            ' A supertype not listed throws.
            Case Else : Throw New NotImplementedException
        End Select
    End Function
End Module
