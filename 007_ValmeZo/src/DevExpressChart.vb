' Builds the DevExpress chart configuration as a nested dictionary and serializes it to JSON,
' adding one section per step. Each section is filled from the panel's chart options and from the
' column roles and series worked out in the other partial file. Each step writes its own top-level
' keys; the argument-axis step also writes commonSeriesSettings. The series step relies on Series,
' so each valueField matches a key that the data rows carry.
Imports Sydadex.Sql

Partial Class DevExpressChart
   Inherits DevExpressPanel

   Public Overrides ReadOnly Property GetJson As Text.Json.JsonElement
      Get
         Dim dic As New Dictionary(Of String, Object)

         AddJsonHeader(dic)
         AddJsonTooltip(dic)
         AddJsonAppearanceSettings(dic)
         AddJsonArgumentAxis(dic)
         AddJsonValueAxis(dic)
         AddJsonLegend(dic)
         AddJsonSeries(dic)
         AddJsonData(dic)

         Return dic.JsonSerialize.ToJsonElement
      End Get
   End Property

   Private Sub AddJsonHeader(dic As Dictionary(Of String, Object))
      Dim header As ChartHeader = Me.DisplayAppearance.ChartOptions?.Header
      If header IsNot Nothing Then
         Dim chartTitleDic As Dictionary(Of String, Object) = dic.AddDictionary("title")
         ' Title text is written only when present; a subtitle gets its own nested dictionary
         ' holding its text.
         chartTitleDic.AddIfNotNull("text", header.Title)

         If header.Subtitle IsNot Nothing Then
            chartTitleDic.AddDictionary("subtitle").Add("text", header.Subtitle)
         End If
      End If
   End Sub

   Private Sub AddJsonTooltip(dic As Dictionary(Of String, Object))
      Dim tooltipDic As Dictionary(Of String, Object) = dic.AddDictionary("tooltip")
      tooltipDic.Add("enabled", True)
      ' The tooltip is always on and placed at the edge, whatever the options say.
      tooltipDic.Add("location", "edge")
   End Sub

   Private Sub AddJsonAppearanceSettings(dic As Dictionary(Of String, Object))
      Dim chartAppearance As ChartAppearance = Me.DisplayAppearance.ChartOptions?.Appearance

      ' The null-conditional chain makes the whole condition Nothing when no appearance is set,
      ' and If treats Nothing as false. So animation is switched off only when an appearance
      ' exists and AnimateChart.ByDefaultTrue returns false.
      If Not chartAppearance?.AnimateChart.ByDefaultTrue Then
         Dim animationDic As Dictionary(Of String, Object) = dic.AddDictionary("animation")
         animationDic.Add("enabled", False)
      End If

      If (chartAppearance?.ShowCrosshairLines).ByDefaultFalse Then
         Dim dic_crosshair As Dictionary(Of String, Object) = dic.AddDictionary("crosshair")
         dic_crosshair.Add("enabled", True)
         Dim crossLabeldic As Dictionary(Of String, Object) = dic_crosshair.AddDictionary("label")
         crossLabeldic.Add("visible", True)
      End If

      If (chartAppearance?.AllowHorizontalNavigation).ByDefaultFalse Then
         Dim scrollBardic As Dictionary(Of String, Object) = dic.AddDictionary("scrollBar")
         scrollBardic.Add("visible", True)
         Dim scrollingHorizontalPosition = "bottom"
         ' A horizontal chart is rotated, which puts the argument axis on the side, so the
         ' scrollbar moves from the bottom to the left.
         If Me.Ishorizontal Then scrollingHorizontalPosition = "left"
         scrollBardic.Add("position", scrollingHorizontalPosition)
         Dim zoomAndPandic As Dictionary(Of String, Object) = dic.AddDictionary("zoomAndPan")
         ' Zoom and pan on the argument axis are turned on together with the scrollbar.
         zoomAndPandic.Add("argumentAxis", "both")
      End If

      If Ishorizontal Then
         ' Horizontal subtypes are drawn by rotating the chart, which swaps where both axes
         ' appear.
         dic.Add("rotated", True)
      End If
   End Sub

   Private Sub AddJsonArgumentAxis(dic As Dictionary(Of String, Object))
      Dim argumentAxis As ArgumentAxis = Me.DisplayAppearance.ChartOptions.ArgumentAxis

      'IMPORTANTE
      'En DevExpress, el sentido de los axis no es el mismo que en los visores de c#
      'c# -> por defecto el argumento se representa en la horizontal (vertical si está rotado) y los valores measure en la vertical (horizontal para rotados)
      'DevExpress -> el "argumentAxis" es el valor y el "valueAxis" el argumento
      'Bajo el nombre de x e y, presentación por defecto: x -> argumentos, y -> valores
      'Bajo el nombre de width y height, las dimensiones del espacio ocupado por el visor

      Dim argumentAxisdic As Dictionary(Of String, Object) = dic.AddDictionary("argumentAxis")
      ' The argument axis is always discrete, so argument values are treated as categories even
      ' when they are numeric.
      argumentAxisdic.Add("type", "discrete")

      If argumentAxis IsNot Nothing Then
         Dim labeldic As Dictionary(Of String, Object) = argumentAxisdic.AddDictionary("label")
         labeldic.Add("visible", argumentAxis.Visible)
         Dim griddic As Dictionary(Of String, Object) = argumentAxisdic.AddDictionary("grid")
         griddic.Add("visible", argumentAxis.GridVisible)
         Dim ticksdic As Dictionary(Of String, Object) = argumentAxisdic.AddDictionary("tick")
         ' Tick marks follow the grid setting rather than a setting of their own, and the axis
         ' line and its labels share Visible.
         ticksdic.Add("visible", argumentAxis.GridVisible)
         argumentAxisdic.Add("visible", argumentAxis.Visible)

         If argumentAxis.Name IsNot Nothing Then
            Dim titledic As Dictionary(Of String, Object) = argumentAxisdic.AddDictionary("title")
            titledic.Add("text", argumentAxis.Name)
         End If
      End If

      'commonSeriesSettings
      Dim dicCommon As Dictionary(Of String, Object) = dic.AddDictionary("commonSeriesSettings")
      ' Every series reads its argument from this field, the same key CreateTwoArgumentsChartData
      ' writes for the argument column. The null-conditional gives Nothing when there is no
      ' dimension.
      dicCommon.Add("argumentField", Me.ArgumentColumn?.ColumnName)
      ' The panel's chart type is the default for all series; AddJsonSeries writes a type only for
      ' series that differ from it.
      dicCommon.Add("type", Me.ChartType.DxType)
   End Sub

   Private Sub AddJsonValueAxis(dic As Dictionary(Of String, Object))
      Dim valueAxis As List(Of Dictionary(Of String, Object)) = dic.AddListOfDictionaries("valueAxis")

      ' The primary and secondary axes are emitted in that order, skipping whichever is not
      ' configured, so valueAxis holds zero, one or two entries.
      Dim measureAxii = {Me.DisplayAppearance.ChartOptions.MeasureAxis, Me.DisplayAppearance.ChartOptions.SecondaryMeasureAxis}.SkipNulls

      For Each measureAxis In measureAxii
         Dim valueAxisDic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

         If Not measureAxis.IsPrimary Then
            ' Only the non-primary axis gets a name. Series with SecondaryAxis reference that Id
            ' in their "axis" entry.
            valueAxisDic.Add("name", measureAxis.Id())
            valueAxisDic.Add("position", "right")
         End If

         Dim labeldic As Dictionary(Of String, Object) = valueAxisDic.AddDictionary("label")
         labeldic.Add("visible", measureAxis.Visible)
         Dim griddic As Dictionary(Of String, Object) = valueAxisDic.AddDictionary("grid")
         griddic.Add("visible", measureAxis.GridVisible)
         Dim ticksdic As Dictionary(Of String, Object) = valueAxisDic.AddDictionary("tick")
         ticksdic.Add("visible", measureAxis.GridVisible)

         If measureAxis.Step.HasValue Then valueAxisDic.Add("tickInterval", measureAxis.Step.Value)

         ' visualRange is added only when at least one bound is set, and each bound is written on
         ' its own. For example, a Min of 0 alone gives {startValue: 0}.
         If measureAxis.Min.HasValue OrElse measureAxis.Max.HasValue Then
            Dim virtualRangedic As Dictionary(Of String, Object) = valueAxisDic.AddDictionary("visualRange")

            If measureAxis.Min.HasValue Then virtualRangedic.Add("startValue", measureAxis.Min.Value)
            If measureAxis.Max.HasValue Then virtualRangedic.Add("endValue", measureAxis.Max.Value)
         End If

         valueAxisDic.Add("visible", measureAxis.Visible)
         ' Whether zero is forced onto the scale depends on the chart type passed in.
         valueAxisDic.Add("showZero", measureAxis.ShowZero(Me.ChartType))

         If measureAxis.Name IsNot Nothing Then
            Dim titledic As Dictionary(Of String, Object) = valueAxisDic.AddDictionary("title")
            titledic.Add("text", measureAxis.Name)
         End If

         valueAxis.Add(valueAxisDic)
      Next
   End Sub

   Private Sub AddJsonLegend(dic As Dictionary(Of String, Object))
      Dim legend As ChartLegend = Me.DisplayAppearance.ChartOptions.Legend
      Dim legendDic As Dictionary(Of String, Object) = dic.AddDictionary("legend")
      If legend IsNot Nothing Then
         ' A hidden legend gets only visible = false and no position.
         If Not legend.Visible Then
            legendDic.Add("visible", legend.Visible)
         Else
            SetJsonLegendPosition(legendDic, legend.FullPosition)
         End If
      Else
         ' Without legend options, the legend is placed at right-top.
         SetJsonLegendPosition(legendDic, ItemFullPosition.RightTop)
      End If
   End Sub

   Private Sub SetJsonLegendPosition(legendDic As Dictionary(Of String, Object), fullPosition As ItemFullPosition)
      ' Enum member names are lowercased to form the widget's alignment strings.
      legendDic.Add("verticalAlignment", fullPosition.VerticalPosition.ToString().ToLower)
      legendDic.Add("horizontalAlignment", fullPosition.HorizontalPosition.ToString().ToLower)

      ' When Position.IsVerticalPosition holds, legend items are laid out horizontally.
      If fullPosition.Position.IsVerticalPosition Then
         legendDic.Add("orientation", "horizontal")
      End If
   End Sub

   Private Sub AddJsonSeries(dic As Dictionary(Of String, Object))
      Dim series As List(Of Dictionary(Of String, Object)) = dic.AddListOfDictionaries("series")

      For Each serieData In Me.Series()
         Dim serieDic As New Dictionary(Of String, Object) From {
            {"valueField", serieData.Name},
            {"name", serieData.Name}
                                                                }
         ' Takes the first non-null of the column's own chart type and the panel's, so a
         ' per-column type overrides the panel default.
         Dim specificSerieType As ChartSerieSubtype = {serieData.Column.ChartType, Me.ChartType}.FirstNotNull.Value

         ' A series on the secondary axis never gets a stack. Only stacked subtypes on the primary
         ' axis are grouped, by the column's Stack.
         If serieData.SecondaryAxis Then
            serieDic.Add("axis", Me.DisplayAppearance.ChartOptions.SecondaryMeasureAxis?.Id)
         ElseIf specificSerieType.IsStacked Then
            serieDic.Add("stack", serieData.Stack)
         End If

         ' A per-series type is written only when it differs from the default in
         ' commonSeriesSettings.
         If specificSerieType <> Me.ChartType Then serieDic.AddIfNotNull("type", specificSerieType.DxType)

         ' AndAlso binds tighter than OrElse, so labels appear on every pie chart, and on other
         ' charts only when ShowLabels is set and true.
         If Me.IsPie OrElse Me.DisplayAppearance.ChartOptions.Appearance?.ShowLabels IsNot Nothing AndAlso DisplayAppearance.ChartOptions.Appearance.ShowLabels Then
            Dim labeldic As Dictionary(Of String, Object) = serieDic.AddDictionary("label")
            labeldic.AddIfNotNull("format", serieData.Column.Format)
            labeldic.Add("visible", True)

            If Me.IsPie Then
               ' Pie labels get a connector line of width 1 to their slice.
               Dim connectorDic As Dictionary(Of String, Object) = labeldic.AddDictionary("connector")
               connectorDic.Add("visible", True)
               connectorDic.Add("width", 1)
            End If
         End If

         series.Add(serieDic)
      Next
   End Sub
End Class
