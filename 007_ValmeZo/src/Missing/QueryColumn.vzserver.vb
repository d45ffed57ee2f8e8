' Adds a QueryColumn constructor that copies a markdown panel's column description onto a new
' column of the given query.
Imports Sydadex.Sql

Partial Public Class QueryColumn

    ''' <summary>
    ''' The column a markdown data panel's DATA COLUMN describes (what MarkdownPanel.Update writes from a column).
    ''' </summary>
    Public Sub New(ByVal consulta As Query, ByVal col As DataColumnElement)
        ' The main constructor runs first, so every assignment below overrides what it set.
        Me.New(consulta, col.Name, col.Value)
        CType(Me, IQueryColumn).Filters = col.Filters
        ' FilterType and Format are copied only when given, so the column otherwise keeps its own
        ' defaults.
        If col.FilterType <> Nothing Then FilterType = col.FilterType
        Visible = col.Visible
        ChartShowOnSecondaryAxis = col.SecondaryAxis
        Alignment = col.Alignment
        If Not String.IsNullOrEmpty(col.Format) Then Format = New CustomFormat With {.StringFormat = col.Format}
        AggregationFunction = col.SummaryType
        ChartStack = col.Stack
        AllowHeaderFiltering = col.AllowHeaderFiltering
        ' A chart type is mapped to its panel type only when one is present.
        If col.ChartType.HasValue Then ChartSerieType = col.ChartType.Value.PanelType
        OrderByPosition = col.OrderByPosition
        IsDescending = col.IsDescending
    End Sub

End Class
