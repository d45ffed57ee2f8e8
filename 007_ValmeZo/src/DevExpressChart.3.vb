' Turns the panel's chart settings and table into the options object for a dxChart or dxPieChart
' widget. The constructor splits the panel's columns into dimensions and measures, and most later
' choices depend on those two lists. One dimension gives one series per measure. Two dimensions
' with one measure give one series per distinct category value. GetJson builds the options section
' by section, and series names must match the data record keys so each series finds its values in
' dataSource.
Imports System.Text.Json
Imports Sydadex.Sql

Public Class DevExpressChart
    Inherits DevExpressPanel

    Sub New(panel As MarkdownPanel, engine As EngineContext)
        MyBase.New(panel, engine)
        ' Only the first catalog decides whether a column's expression is a measure. The split
        ' happens once, here, so both lists stay fixed for the life of this object.
        Dim catalog = engine.Catalogs.First
        _DimensionColumns = Me.Panel.Columns.Where(Function(col) Not col.Value.RenreVo.ToExpression(catalog).IsMeasure).ToList()
        ' Measures are whatever is not a dimension, so each panel column ends up in one of the two
        ' lists.
        _MeasureColumns = Me.Panel.Columns.Except(DimensionColumns).ToList()
    End Sub

    Public Overrides Function UpdateCode() As String
        ' Pie charts need the dxPieChart widget, and the rest of the call stays the same.
        UpdateCode = "$('#*').dxChart(data.*);".NoTranslate
        If ChartType.IsPie Then
            UpdateCode = UpdateCode.Replace("dxChart", "dxPieChart")
        End If
    End Function

    ReadOnly Property ChartType As ChartSerieSubtype
        Get
            Return Panel.Chart.ChartType
        End Get
    End Property

    ReadOnly Property Ishorizontal As Boolean
        Get
            Return ChartType.IsHoritontal
        End Get
    End Property

    ReadOnly Property SecondaryChartType As ChartSerieSubtype
        Get
            ' With no secondary type set, series on the secondary axis are drawn as lines.
            Return If(Panel.Chart.SecondaryChartType, ChartSerieSubtype.Line)
        End Get
    End Property

    ReadOnly Property IsPie As Boolean
        Get
            Return ChartType.IsPie()
        End Get
    End Property

    ReadOnly Property IsStacked As Boolean
        Get
            Return ChartType.IsStacked()
        End Get
    End Property

    ReadOnly Property ArgumentColumn As DataColumnElement
        Get
            ' The swap only moves the argument to the last dimension in the two-argument layout;
            ' in every other layout the first dimension is the argument.
            If Panel.Appearance?.ArgumentsSwapped AndAlso IsTwoArgumentsChart Then
                Return DimensionColumns.LastOrDefault
            Else
                Return DimensionColumns.FirstOrDefault
            End If
        End Get
    End Property

    ReadOnly Property CategoryColumn As DataColumnElement
        Get
            ' This mirrors ArgumentColumn, so with two dimensions one is the argument and the
            ' other the category. The category is read only on the two-argument paths.
            If Panel.Appearance?.ArgumentsSwapped Then
                Return DimensionColumns.FirstOrDefault
            Else
                Return DimensionColumns.LastOrDefault
            End If
        End Get
    End Property

    ReadOnly Property IsSingleArgumentChart As Boolean
        Get
            Return DimensionColumns.Count = 1
        End Get
    End Property
    ReadOnly Property IsTwoArgumentsChart As Boolean
        Get
            ' Exactly one measure is required because that measure is split into one series per
            ' category value.
            Return DimensionColumns.Count = 2 AndAlso MeasureColumns.Count = 1
        End Get
    End Property

    ReadOnly Property DimensionColumns As List(Of DataColumnElement)
    ReadOnly Property MeasureColumns As List(Of DataColumnElement)

    Class Serie
        Sub New(column As DataColumnElement)
            _Column = column
        End Sub
        Sub New(column As DataColumnElement, categoryValue As Object)
            _Column = column
            _CategoryValue = categoryValue
        End Sub
        Public ReadOnly Property Column As DataColumnElement
        Public ReadOnly Property CategoryValue As Object
        ''' <summary>
        ''' In two-argument charts the name is the category value's text, which is also the key that
        ''' CreateTwoArgumentsChartData stores the measure under.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                If CategoryValue Is Nothing Then
                    Return Column.Name
                Else
                    Return CategoryValue.ToString()
                End If
            End Get
        End Property
        ReadOnly Property Stack As String
            Get
                Return Column.Stack
            End Get
        End Property
        ReadOnly Property SecondaryAxis As String
            Get
                Return CStr(Column.SecondaryAxis)
            End Get
        End Property
    End Class

    Function Series() As List(Of Serie)
        If IsSingleArgumentChart Then
            Return MeasureColumns.Select(Function(col) New Serie(col)).ToList
        ElseIf IsTwoArgumentsChart Then
            ' Example: category values B, A, B give two series, one for A and one for B, in the
            ' order Ordered produces, and both read the single measure column.
            Return Table.GetColumn(CategoryColumn.Name).Values.Distinct.Ordered.Select(Function(val) New Serie(MeasureColumns.Single, val)).ToList
        Else
            ' Any other mix of columns is rejected: no dimension, three or more dimensions, or two
            ' dimensions with several measures.
            Throw New NotImplementedException 'multimeasures
        End If
    End Function

    Public Overrides Function CreateData() As IEnumerable(Of Dictionary(Of String, Object))
        If IsSingleArgumentChart Then
            Return MyBase.CreateData()
        ElseIf IsTwoArgumentsChart Then
            Return CreateTwoArgumentsChartData()
        Else
            Throw New NotImplementedException 'multimeasures
        End If
    End Function

    'mutar la tabla para generar el data Source necesario para formatearla como si fueran dos eje X
    Private Function CreateTwoArgumentsChartData() As IEnumerable(Of Dictionary(Of String, Object))
        ' Each source row becomes one sparse record holding three things: the row index under Key,
        ' the argument value, and the measure stored under the category value's text.
        Dim newDimensionColumnName = ArgumentColumn.Name
        Dim rows = New List(Of Dictionary(Of String, Object))
        Dim i As Integer = 0
        Dim measureColumnName = MeasureColumns.Single.Name
        Dim categoryColumnName = CategoryColumn.Name
        ' Example: rows (Jan, A, 5) and (Jan, B, 7) give {Key 0, argument Jan, A 5} and {Key 1,
        ' argument Jan, B 7}. Series A and B then each take their points only from the records
        ' that carry their key.
        For Each row In Table.DataRows
            rows.Add(New Dictionary(Of String, Object) From {
                {Key, i},
                {newDimensionColumnName, row(newDimensionColumnName)},
                {row(categoryColumnName).ToString, row(measureColumnName)}
            })
            i += 1
        Next
        ' Records are ordered by the argument's text, so numeric arguments sort as strings (10
        ' before 9). OrderBy is lazy until AddJsonData calls ToList.
        Return rows.OrderBy(Function(r) r(newDimensionColumnName)?.ToString)
    End Function

    Public Overrides Function GetJson() As JsonElement
        ' A new dictionary is built on each call. AddJsonSeries and AddJsonData both follow the
        ' same layout test, which keeps series value fields and data keys in step.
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
    End Function

    Private Sub AddJsonHeader(dic As Dictionary(Of String, Object))
        Dim header = Panel.Header
        ' With no header the title section is left out entirely; a header with no title still
        ' produces an empty title object.
        If header IsNot Nothing Then
            With dic.AddDictionary("title")
                .AddIfNotNull("text", header.Title)
                If header.Subtitle IsNot Nothing Then
                    .AddDictionary("subtitle").Add("text", header.Subtitle)
                End If
            End With
        End If
    End Sub

    Private Sub AddJsonTooltip(dic As Dictionary(Of String, Object))
        With dic.AddDictionary("tooltip")
            .Add("enabled", True)
            .Add("location", "edge")
        End With
    End Sub

    Private Sub AddJsonAppearanceSettings(dic As Dictionary(Of String, Object))
        ' Animation is written only to switch it off. When AnimateChart is set, nothing is written
        ' and the widget's own setting applies.
        If Not (Panel.Appearance?.AnimateChart).ByDefaultFalse Then
            dic.AddDictionary("animation").Add("enabled", False)
        End If
        If (Panel.Appearance?.ShowCrosshairLines).ByDefaultFalse Then
            With dic.AddDictionary("crosshair")
                .Add("enabled", True)
                .AddDictionary("label").Add("visible", True)
            End With

        End If
        If (Panel.Appearance?.AllowHorizontalNavigation).ByDefaultFalse Then
            With dic.AddDictionary("scrollBar")
                .Add("visible", True)
                Dim position = "bottom"
                ' Rotated charts run the argument axis down the side, so the scroll bar moves to
                ' the left with it.
                If Ishorizontal Then
                    position = "left"
                End If
                .Add("position", position)
            End With
            With dic.AddDictionary("zoomAndPan")
                .Add("argumentAxis", "both")
            End With
        End If
        ' rotated swaps the argument and value axes for horizontal chart types.
        If Ishorizontal Then
            dic.Add("rotated", True)
        End If
    End Sub

    Private Sub AddJsonArgumentAxis(dic As Dictionary(Of String, Object))
        Dim axis = Panel.ArgumentAxis
        With dic.AddDictionary("argumentAxis")
            ' A discrete axis treats each argument value as its own category, even numbers.
            .Add("type", "discrete")
            If axis IsNot Nothing Then
                .AddDictionary("label").Add("visible", axis.Visible)
                .AddDictionary("grid").Add("visible", axis.GridVisible)
                ' Tick visibility follows GridVisible, not the axis Visible flag.
                .AddDictionary("tick").Add("visible", axis.GridVisible)
                .Add("visible", axis.Visible)
                If axis.Name IsNot Nothing Then
                    .AddDictionary("title").Add("text", axis.Name)
                End If
            End If
        End With
        With dic.AddDictionary("commonSeriesSettings")
            ' This is null when there are no dimensions. In the two-argument layout it names the
            ' field written by CreateTwoArgumentsChartData.
            .Add("argumentField", ArgumentColumn?.Name)
            If IsStacked Then
                ' Stacked types are set once here for every series, so AddJsonSeries gives primary
                ' series a stack name instead of a type.
                .Add("type", ChartType.DxType)
            End If
        End With

    End Sub

    Private Sub AddJsonValueAxis(dic As Dictionary(Of String, Object))
        Dim valueAxis = dic.AddListOfDictionaries("valueAxis")
        ' At most two axes are written, and a missing secondary axis is simply skipped.
        For Each axis In {Panel.MeasureAxis, Panel.SecondaryMeasureAxis}.SkipNulls
            Dim axisDic = New Dictionary(Of String, Object)
            If Not axis.IsPrimary Then
                ' The name is what a series' axis setting refers to; AddJsonSeries passes
                ' SecondaryMeasureAxis.Id.
                axisDic.Add("name", axis.Id)
                axisDic.Add("position", "right")
            End If
            axisDic.AddDictionary("label").Add("visible", axis.Visible)
            axisDic.AddDictionary("grid").Add("visible", axis.GridVisible)
            axisDic.AddDictionary("tick").Add("visible", axis.GridVisible)

            If axis.Step IsNot Nothing Then
                axisDic.Add("tickInterval", axis.Step)
            End If
            ' Min and max are independent: a min of 0 with no max writes only startValue.
            If axis.Min IsNot Nothing Or axis.Max IsNot Nothing Then
                With axisDic.AddDictionary("visualRange")
                    If axis.Min IsNot Nothing Then
                        .Add("startValue", axis.Min)
                    End If
                    If axis.Max IsNot Nothing Then
                        .Add("endValue", axis.Max)
                    End If
                End With
            End If
            axisDic.Add("visible", axis.Visible)
            axisDic.Add("showZero", axis.ShowZero(ChartType))
            If axis.Name IsNot Nothing Then
                axisDic.AddDictionary("title").Add("text", axis.Name)
            End If
            valueAxis.Add(axisDic)
        Next
    End Sub

    Private Sub AddJsonLegend(dic As Dictionary(Of String, Object))
        Dim legend = Panel.Legend
        Dim legendDic = dic.AddDictionary("legend")
        If legend IsNot Nothing Then
            ' A hidden legend writes only visible false and no position. A missing legend falls
            ' back to RightTop.
            If Not legend.Visible Then
                legendDic.Add("visible", legend.Visible)
            Else
                SetJsonLegendPosition(legendDic, legend.FullPosition)
            End If
        Else
            SetJsonLegendPosition(legendDic, ItemFullPosition.RightTop)
        End If
    End Sub
    Private Sub SetJsonLegendPosition(legendDic As Dictionary(Of String, Object), fullPosition As ItemFullPosition)
        ' Enum member names are lowercased to form the widget's alignment strings.
        legendDic.Add("verticalAlignment", fullPosition.VerticalPosition.ToString.ToLower)
        legendDic.Add("horizontalAlignment", fullPosition.HorizontalPosition.ToString.ToLower)
        ' When the position reports itself as vertical, legend items are laid out in a row.
        If fullPosition.Position.IsVerticalPosition Then
            legendDic.Add("orientation", "horizontal")
        End If
    End Sub

    Private Sub AddJsonSeries(dic As Dictionary(Of String, Object))
        Dim serie = dic.AddListOfDictionaries("series")
        For Each col In Series()
            Dim serieDic = New Dictionary(Of String, Object) From {
                {"valueField", col.Name},
                {"name", col.Name}
            }
            ' Secondary-axis series always get an explicit type, even in stacked charts, so they
            ' can be drawn differently from the primary series.
            If CBool(col.SecondaryAxis) Then
                serieDic.Add("axis", Panel.SecondaryMeasureAxis?.Id)
                serieDic.Add("type", SecondaryChartType.DxType)
            Else
                If IsStacked Then
                    serieDic.Add("stack", col.Stack)
                Else
                    serieDic.Add("type", ChartType.DxType)
                End If

            End If

            ' Pie charts always show labels, with a connector of width 1; other types show labels
            ' only when ShowLabels is set.
            If IsPie OrElse (Panel.Appearance?.ShowLabels).ByDefaultFalse Then

                With serieDic.AddDictionary("label")
                    .Add("visible", True)
                    If IsPie Then
                        With .AddDictionary("connector")
                            .Add("visible", True)
                            .Add("width", 1)
                        End With
                    End If
                End With
            End If
            serie.Add(serieDic)
        Next
    End Sub

    Private Sub AddJsonData(dic As Dictionary(Of String, Object))
        ' ToList evaluates the ordered two-argument records, or the base data, into a concrete
        ' list before serialization.
        Dim data = CreateData.ToList()
        dic.Add("dataSource", data)
    End Sub


End Class
