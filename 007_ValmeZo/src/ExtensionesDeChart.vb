' Extension methods that classify a ChartSerieSubtype and translate it into a ChartSerieType, a
' PanelType or a lowercase series-type string. Most checks read the enum member's name, so words
' in the name such as Bar, Area, Stack and Horizontal carry the meaning. PanelType and DxType use
' explicit tables instead. ToChartSerieSubtype inverts PanelType by searching, so the two must
' stay consistent.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeChart
    <Extension> Public Function SerieType(subtype As ChartSerieSubtype) As ChartSerieType
        ' The checks run in order on the lowercased name. Any name containing bar is a bar, so
        ' StackedHorizontalBar gives Bar. Names containing area or line both give Line, so
        ' SplineArea and Spline are Line too, because spline contains line.
        If subtype.ToString.ToLower.Contains("bar") Then Return ChartSerieType.Bar
        If subtype.ToString.ToLower.Contains("area") Then Return ChartSerieType.Line
        If subtype.ToString.ToLower.Contains("line") Then Return ChartSerieType.Line
        ' Donut and Bubble have no telling word in their names, so they are mapped by value.
        If subtype = ChartSerieSubtype.Donut Then Return ChartSerieType.Pie
        If subtype = ChartSerieSubtype.Bubble Then Return ChartSerieType.PointsXY
        ' Remaining subtypes, such as Pie or PointsXY, parse their own name as a ChartSerieType,
        ' with Bar as the fallback.
        Return subtype.ToString.ToEnum(GetType(ChartSerieType), ChartSerieType.Bar)
    End Function

    <Extension> Public Function IsPie(subtype As ChartSerieSubtype) As Boolean
        Return subtype.SerieType = ChartSerieType.Pie
    End Function

    <Extension> Public Function IsArea(subtype As ChartSerieSubtype) As Boolean
        If subtype.SerieType = ChartSerieType.Line Then
            ' This match on Area is case-sensitive. StackedSplineArea is Line by SerieType and
            ' contains Area, so it gives True. Spline gives False.
            Return subtype.ToString.Contains(ChartSerieSubtype.Area.ToString)
        End If
        Return False
    End Function

    <Extension> Public Function IsStacked(subtype As ChartSerieSubtype) As Boolean
        ' The case-sensitive match on Stack also catches FullStacked names, so FullStackedBar is
        ' stacked too.
        Return subtype.SerieType.IsIn(ChartSerieType.Line, ChartSerieType.Bar) AndAlso subtype.ToString.Contains("Stack")
    End Function

    <Extension> Public Function IsFullStacked(subtype As ChartSerieSubtype) As Boolean
        Return subtype.SerieType.IsIn(ChartSerieType.Line, ChartSerieType.Bar) AndAlso subtype.ToString.ToLower.Contains("FullStack".ToLower)
    End Function

    <Extension> Public Function IsHoritontal(subtype As ChartSerieSubtype) As Boolean
        ' Only the name decides here, with no SerieType check.
        Return subtype.ToString.Contains("Horizontal")
    End Function

    <Extension> Friend Function DxType(subtype As ChartSerieSubtype) As String
        ' The table is rebuilt on each call. Horizontal and vertical stacked bars share one
        ' string, so orientation is not carried here.
        Dim dic As New Dictionary(Of ChartSerieSubtype, String) From {
            {ChartSerieSubtype.StackedBar, "stackedBar"}, {ChartSerieSubtype.StackedHorizontalBar, "stackedBar"},
            {ChartSerieSubtype.FullStackedHorizontalBar, "fullstackedBar"}, {ChartSerieSubtype.FullStackedBar, "fullstackedBar"},
            {ChartSerieSubtype.Spline, "spline"}, {ChartSerieSubtype.Area, "area"}, {ChartSerieSubtype.SplineArea, "splinearea"},
            {ChartSerieSubtype.FullStackedArea, "fullstackedarea"}, {ChartSerieSubtype.StackedSplineArea, "stackedsplinearea"},
            {ChartSerieSubtype.StackedArea, "stackedarea"}, {ChartSerieSubtype.FullStackedSplineArea, "fullstackedsplinearea"},
            {ChartSerieSubtype.Donut, "doughnut"}}
        If dic.ContainsKey(subtype) Then Return dic(subtype)
        ' Subtypes not in the table, such as Bar, Line or Pie, use their SerieType's
        ' DescriptionAttribute.
        Return subtype.SerieType.DescriptionAttribute
    End Function

    <Extension> Public Function PanelType(subtype As ChartSerieSubtype) As PanelType
        Select Case subtype
            Case ChartSerieSubtype.Bar : Return ValmeZo.PanelType.Bars
            Case ChartSerieSubtype.StackedBar : Return ValmeZo.PanelType.BarsStacked
            Case ChartSerieSubtype.FullStackedBar : Return ValmeZo.PanelType.BarsFullStacked
            Case ChartSerieSubtype.HorizontalBar : Return ValmeZo.PanelType.BarsHorizontal
            Case ChartSerieSubtype.StackedHorizontalBar : Return ValmeZo.PanelType.BarsHorizontalStacked
            Case ChartSerieSubtype.FullStackedHorizontalBar : Return ValmeZo.PanelType.BarsHorizontalFullStacked

            Case ChartSerieSubtype.Line : Return ValmeZo.PanelType.Line
            Case ChartSerieSubtype.Spline : Return ValmeZo.PanelType.LineCorved

            Case ChartSerieSubtype.Area : Return ValmeZo.PanelType.Areas
            Case ChartSerieSubtype.SplineArea : Return ValmeZo.PanelType.AreasCorved
            Case ChartSerieSubtype.StackedArea : Return ValmeZo.PanelType.AreasStacked
            Case ChartSerieSubtype.StackedSplineArea : Return ValmeZo.PanelType.AreasCorvedStacked
            Case ChartSerieSubtype.FullStackedArea : Return ValmeZo.PanelType.AreasFullStacked
            Case ChartSerieSubtype.FullStackedSplineArea : Return ValmeZo.PanelType.AreasCorvedFullStacked

            Case ChartSerieSubtype.Pie : Return ValmeZo.PanelType.Pie
            Case ChartSerieSubtype.Donut : Return ValmeZo.PanelType.Donut

            Case ChartSerieSubtype.PointsXY : Return ValmeZo.PanelType.PointsXY
            Case ChartSerieSubtype.Bubble : Return ValmeZo.PanelType.Bubble

            Case Else : Return ValmeZo.PanelType.Bars
        End Select
    End Function

    <Extension> Public Function ToChartSerieSubtype(panelType As PanelType) As ChartSerieSubtype
        ' Scans the ChartSerieSubtype values in enum order and takes the first whose PanelType
        ' matches. Panel types that no subtype produces, such as LineStep or Table, give Bar.
        Return GetEnumValues(Of ChartSerieSubtype).Cast(Of ChartSerieSubtype).FirstOrDefault(Function(subtype) subtype.PanelType = panelType, ChartSerieSubtype.Bar)
    End Function
End Module
