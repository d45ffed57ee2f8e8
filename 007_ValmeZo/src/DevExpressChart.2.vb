' Sets up a DevExpress chart panel by splitting the panel's columns into dimensions and measures.
' It then decides which dimension feeds the argument axis and which one splits the values into
' series. There are two layouts: one dimension with any number of measures, where each measure is
' a series, and two dimensions with exactly one measure, where each distinct category value is a
' series. Series and CreateData make the same choice, so series names must match the field names
' written into the data rows.
Imports Sydadex.Sql

Partial Public Class DevExpressChart
   Inherits DevExpressPanel

   Public Sub New(source As IDisplaySource, opt As MarkdownOptions, engine As EngineContext)
      MyBase.New(source, opt, engine)

      ' Where keeps the order of Columns, so First and Last on DimensionColumns pick the first and
      ' second dimension as declared.
      _DimensionColumns = Me.Columns.Where(Function(col) Not col.IsMeasure).ToList
      ' Every column that is not a dimension counts as a measure; both lists are filled once here
      ' and never rebuilt.
      _MeasureColumns = Columns.Except(DimensionColumns).ToList
   End Sub

   Public Overrides Function UpdateCode() As String
      Dim uc As String = NoTranslate("$('#*').dxChart(data.*);")
      ' Pie subtypes need the dxPieChart widget instead of dxChart; the rest of the snippet stays
      ' the same.
      If ChartType.IsPie Then uc = uc.Replace("dxChart", "dxPieChart")

      Return uc
   End Function

   Public ReadOnly Property ChartType As ChartSerieSubtype
      Get
         Return Me.DisplayAppearance.PanelType.ToChartSerieSubtype
      End Get
   End Property


   Public ReadOnly Property Ishorizontal As Boolean
      Get
         Return Me.ChartType.IsHoritontal
      End Get
   End Property

   Public ReadOnly Property IsPie As Boolean
      Get
         Return Me.ChartType.IsPie
      End Get
   End Property

   Public ReadOnly Property IsStacked As Boolean
      Get
         Return Me.ChartType.IsStacked
      End Get
   End Property

   Public ReadOnly Property ArgumentsSwapped As Boolean
      Get
         Return Me.DisplayAppearance.ChartOptions?.Appearance?.ArgumentsSwapped
      End Get
   End Property

   Public ReadOnly Property ArgumentColumn As DevExpressColumn
      Get
         ' Swapping only applies to a chart with two dimensions and one measure; in every other
         ' case the first dimension is the argument.
         If Me.ArgumentsSwapped AndAlso Me.IsTwoArgumentsChart Then
            Return DimensionColumns.LastOrDefault
         Else
            Return DimensionColumns.FirstOrDefault
         End If
      End Get
   End Property

   Public ReadOnly Property CategoryColumn As DevExpressColumn
      Get
         ' Unlike ArgumentColumn, this does not check the layout. A missing option makes the
         ' condition Nothing, which If treats as false, so the last dimension is used; with a
         ' single dimension that is the argument column itself.
         If DisplayAppearance.ChartOptions?.Appearance?.ArgumentsSwapped Then
            Return DimensionColumns.FirstOrDefault
         Else
            Return DimensionColumns.LastOrDefault
         End If
      End Get
   End Property

   Public ReadOnly Property IsSingleArgumentChart As Boolean
      Get
         Return Me.DimensionColumns.Count = 1
      End Get
   End Property

   Public ReadOnly Property IsTwoArgumentsChart As Boolean
      Get
         Return Me.DimensionColumns.Count = 2 AndAlso Me.MeasureColumns.Count = 1
      End Get
   End Property

   Private _DimensionColumns As List(Of DevExpressColumn)
   Public ReadOnly Property DimensionColumns As List(Of DevExpressColumn)
      Get
         Return _DimensionColumns
      End Get
   End Property

   Private _MeasureColumns As List(Of DevExpressColumn)
   Public ReadOnly Property MeasureColumns As List(Of DevExpressColumn)
      Get
         Return _MeasureColumns
      End Get
   End Property

   Public Class Serie
      Public ReadOnly Property Column As DevExpressColumn
      Public ReadOnly Property CategoryValue As Object

      Public Sub New(column As DevExpressColumn)
         Me.Column = column
      End Sub

      Public Sub New(column As DevExpressColumn, categoryValue As Object)
         Me.Column = column
         Me.CategoryValue = categoryValue
      End Sub

      Public ReadOnly Property Name As String
         Get
            Return If(CategoryValue Is Nothing, Me.Column.ColumnName, CategoryValue.ToString)
         End Get
      End Property
      Public ReadOnly Property Stack As String
         Get
            Return Me.Column.Stack
         End Get
      End Property
      Public ReadOnly Property SecondaryAxis As Boolean
         Get
            Return Me.Column.SecondaryAxis
         End Get
      End Property
   End Class


   Public Function Series() As List(Of Serie)
      If Me.IsSingleArgumentChart Then
         Return Me.MeasureColumns.Select(Function(col) New Serie(col)).ToList
      ElseIf Me.IsTwoArgumentsChart Then
         ' Each distinct category value becomes a series on the single measure, named by the
         ' value's text. For example, categories A and B give series "A" and "B".
         Return (Me.Table.GetColumn(Me.CategoryColumn.ColumnName).Values(Nothing).Distinct.Ordered).Select(Function(val) New Serie(Me.MeasureColumns.Single, val)).ToList
      Else
         ' Any other layout falls here: no dimensions, three or more, or two dimensions with other
         ' than exactly one measure.
         Throw New NotImplementedException
      End If
   End Function

   Public Overrides Function CreateData() As IEnumerable(Of Dictionary(Of String, Object))
      If Me.IsSingleArgumentChart Then
         Return MyBase.CreateData
      ElseIf Me.IsTwoArgumentsChart Then
         Return CreateTwoArgumentsChartData()
      Else
         Throw New NotImplementedException
      End If
   End Function

   Private Function CreateTwoArgumentsChartData() As IEnumerable(Of Dictionary(Of String, Object))
      Dim data = New List(Of Dictionary(Of String, Object))
      Dim i = 0

      Dim argumentColumn As String = Me.ArgumentColumn.ColumnName
      Dim measureColumn As String = Me.MeasureColumns.Single.ColumnName
      Dim categoryColumn As String = Me.CategoryColumn.ColumnName

      ' Each row becomes one point holding its index under Key, its argument value, and the
      ' measure stored under the row's category text. So row (Jan, A, 5) yields {Key: 0, Month:
      ' Jan, A: 5}, which the series named "A" reads through its valueField.
      For Each row In Me.Table.SortedDataRowsForChart(Me.Columns.Select(Function(col) col.Column).ToList, Me.ArgumentsSwapped)
         data.Add(New Dictionary(Of String, Object) From {
                  {Me.Key, i},
                  {argumentColumn, row(argumentColumn)},
                  {row(categoryColumn).ToString(), row(measureColumn)}
                                                         })
         i += 1
      Next

      ' Sorted by the argument's text. OrderBy is stable, so rows with the same argument keep the
      ' order SortedDataRowsForChart gave them.
      Return data.OrderBy(Function(item) item(argumentColumn)?.ToString)
   End Function
End Class
