Imports ValmeZo
Imports DevExpress.Xpf.Charts

Namespace Reports

    ''' <summary>
    ''' The chart series and diagram that stand for each chart panel type, and the point helpers the
    ''' chart view fills its series with.
    ''' </summary>
    Public Module ChartFactory

        ''' <summary>The series class drawn for a panel type (a bar series for types with no chart of their own).</summary>
        Public Function TipoGraficoDevExpress(t As PanelType) As Type
            Select Case t
                Case PanelType.BarsStacked, PanelType.BarsHorizontalStacked : Return GetType(BarStackedSeries2D)
                Case PanelType.BarsFullStacked, PanelType.BarsHorizontalFullStacked : Return GetType(BarFullStackedSeries2D)
                Case PanelType.Areas : Return GetType(AreaSeries2D)
                Case PanelType.AreasStacked : Return GetType(AreaStackedSeries2D)
                Case PanelType.AreasFullStacked : Return GetType(AreaFullStackedSeries2D)
                Case PanelType.AreasCorved, PanelType.AreasCorvedStacked, PanelType.AreasCorvedFullStacked : Return GetType(SplineAreaSeries2D)
                Case PanelType.AreasStep : Return GetType(StepAreaSeries2D)
                Case PanelType.Line : Return GetType(LineSeries2D)
                Case PanelType.LineCorved : Return GetType(SplineSeries2D)
                Case PanelType.LineStep : Return GetType(StepLineSeries2D)
                Case PanelType.Pie : Return GetType(PieSeries2D)
                Case PanelType.Donut : Return GetType(DonutSeries2D)
                Case PanelType.NestedDonut : Return GetType(NestedDonutSeries2D)
                Case PanelType.PointsXY : Return GetType(PointSeries2D)
                Case PanelType.Bubble, PanelType.MapCircular : Return GetType(BubbleSeries2D)
                Case PanelType.Funnel : Return GetType(FunnelSeries2D)
                Case PanelType.Stock : Return GetType(StockSeries2D)
                Case PanelType.CandleStick : Return GetType(CandleStickSeries2D)
                Case Else : Return GetType(BarSideBySideSeries2D)
            End Select
        End Function

        Public Function CreateSeriesInstanceByPanelType(t As PanelType) As Series
            Return CType(Activator.CreateInstance(TipoGraficoDevExpress(t)), Series)
        End Function

        ''' <summary>Pie-like series go on a simple diagram, funnels on a funnel diagram, the rest on an XY diagram (rotated for horizontal bars).</summary>
        Public Function DiagramTypeFromPanelType(t As PanelType) As Type
            Dim serie = TipoGraficoDevExpress(t)
            If GetType(PieSeries2D).IsAssignableFrom(serie) Then Return GetType(SimpleDiagram2D)
            If serie Is GetType(FunnelSeries2D) Then Return GetType(FunnelDiagram2D)
            Return GetType(XYDiagram2D)
        End Function

        Public Function CreateDiagramByPanelType(t As PanelType) As Diagram
            Dim d = CType(Activator.CreateInstance(DiagramTypeFromPanelType(t)), Diagram)
            Dim xy = TryCast(d, XYDiagram2D)
            If xy IsNot Nothing Then
                xy.Rotated = t = PanelType.BarsHorizontal OrElse t = PanelType.BarsHorizontalStacked OrElse t = PanelType.BarsHorizontalFullStacked
            End If
            Return d
        End Function

        ''' <summary>The argument of a point as it was given: a date, a number or a text.</summary>
        Public Function CurrentArgument(p As SeriesPoint) As Object
            If p Is Nothing Then Return Nothing
            If p.DateTimeArgument <> Date.MinValue Then Return p.DateTimeArgument
            If TypeOf p.ActualArgument Is Double Then Return p.NumericalArgument
            Return p.Argument
        End Function

        Public Function IsUsingArgument(p As SeriesPoint, argument As Object) As Boolean
            If argument Is Nothing OrElse argument Is DBNull.Value Then Return p.Argument Is Nothing
            If TypeOf argument Is DateTime Then Return p.DateTimeArgument = CDate(argument)
            If argument.GetType.IsNumericType Then Return p.NumericalArgument = CDbl(argument)
            Return String.Equals(p.Argument, argument.ToString, StringComparison.CurrentCultureIgnoreCase)
        End Function

        ''' <summary>Rows repeating the argument of a point add their value to it.</summary>
        Public Sub CombineValue(p As SeriesPoint, value As Double)
            p.Value += value
        End Sub

        ''' <summary>A funnel with indicators only: one point per column of the first row.</summary>
        Public Sub PopulateFunnelWithoutDimensions(serie As Series, dt As DataTable)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            Dim row = dt.Rows(0)
            For Each col As DataColumn In dt.Columns
                Dim v = row(col)
                Dim d As Double = If(v Is DBNull.Value OrElse Not IsNumeric(v), 0, CDbl(v))
                serie.Points.Add(New SeriesPoint(col.Caption, d) With {.Tag = row})
            Next
        End Sub

        ''' <summary>
        ''' Shows the arguments as categories in their order; with a pattern (e.g. "dd/MM/yyyy") the
        ''' category text is the argument formatted with it.
        ''' </summary>
        Public Sub SetQualitative(serie As Series, argumentPattern As String)
            serie.ArgumentScaleType = ScaleType.Qualitative
            If String.IsNullOrEmpty(argumentPattern) Then Return
            For Each p In serie.Points
                Dim a = CurrentArgument(p)
                If TypeOf a Is IFormattable Then p.Argument = CType(a, IFormattable).ToString(argumentPattern, Nothing)
            Next
        End Sub

    End Module

End Namespace
