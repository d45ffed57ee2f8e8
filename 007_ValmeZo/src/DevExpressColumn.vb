' Wraps one DisplayColumn and reads its settings back in the form DevExpress grid and chart
' columns expect: lower-cased names, Nothing for unset values, and an alignment derived from
' whether the column is a measure. Every property reads through Column, which only the constructor
' sets, so the wrapper keeps no state of its own. DevExpressPanel builds one wrapper per display
' column and reads ColumnName and SortColumnName when it fills rows. DevExpressTable reads the
' rest when it writes the grid's column and summary options.
Imports Sydadex.Sql

Public Class DevExpressColumn
    Private _Column As DisplayColumn

    Public ReadOnly Property Alignment As String
        Get
            ' An unspecified alignment falls back by kind: a measure column gets Right and any
            ' other column gets Left. An explicit alignment is kept, and the result is the enum
            ' value's name.
            Dim a As Alignment? = If(Column.Alignment = Global.ValmeZo.Alignment.NotSpecified, If(IsMeasure, Global.ValmeZo.Alignment.Right, Global.ValmeZo.Alignment.Left), Column.Alignment)
            Return a.ToString()
        End Get
    End Property

    Private ReadOnly Property AggregationType As AggregationTypes
        Get
            Return Column.AggregationFunction
        End Get
    End Property

    Public ReadOnly Property Summary As String
        Get
            ' Only aggregations other than Default and None give a summary. The lower-cased enum
            ' name, such as "sum" for Sum, becomes the DevExpress summaryType.
            If HasSummary Then
                Return AggregationType.ToString.ToLowerInvariant()
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property HasSummary As Boolean
        Get
            Return Not AggregationType.IsIn(AggregationTypes.Default, AggregationTypes.None)
        End Get
    End Property

    Public ReadOnly Property HasSumSummary As Boolean
        Get
            Return AggregationType = AggregationTypes.Sum
        End Get
    End Property

    Public ReadOnly Property Format As Dictionary(Of String, Object)
        Get
            ' The null-conditional call yields Nothing when the column has no format, instead of
            ' failing.
            Return Column.Format?.ToDxFormat()
        End Get
    End Property

    Public ReadOnly Property SortColumnName As String
        Get
            ' LOV returns Nothing here, so this property also yields Nothing. A non-Nothing list
            ' would add a field named __lov__ plus the column name, which CreateData fills with
            ' the value's position in the list and the grid uses as its sort value.
            If LOV IsNot Nothing Then
                Return NoTranslate($"__lov__{ColumnName}")
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property LOV As List(Of Object)
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property IsMeasure As Boolean
        Get
            Return Column.IsMeasure
        End Get
    End Property

    Public ReadOnly Property ColumnName As String
        Get
            Return Column.FieldName
        End Get
    End Property

    Public ReadOnly Property ChartType As ChartSerieSubtype?
        Get
            ' Undefined yields Nothing rather than a chart subtype.
            If Column.ChartSerieType = PanelType.Undefined Then
                Return Nothing
            End If
            Return Column.ChartSerieType.ToChartSerieSubtype()
        End Get
    End Property

    Public ReadOnly Property Stack As String
        Get
            Return Column.ChartStack
        End Get
    End Property

    Public ReadOnly Property SecondaryAxis As Boolean
        Get
            Return Column.ChartShowOnSecondaryAxis
        End Get
    End Property

    Public ReadOnly Property AllowHeaderFiltering As Boolean
        Get
            Return Column.AllowHeaderFiltering
        End Get
    End Property

    Public ReadOnly Property AllowSorting As Boolean?
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Visible As Boolean
        Get
            Return Column.IsVisible
        End Get
    End Property
    Public ReadOnly Property SortIndex As Integer?
        Get
            ' A negative SortIndex marks a column that takes no part in sorting and maps to
            ' Nothing, so no sortIndex is sent for it.
            If Column.SortIndex >= 0 Then
                Return Column.SortIndex
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property SortOrder As String
        Get
            ' OrderMode.None maps to Nothing, and any other mode is sent as its lower-cased enum
            ' name.
            If Not Column.SortMode = OrderMode.None Then
                Return Column.SortMode.ToString.ToLowerInvariant
            End If
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property Column As DisplayColumn
        Get
            Return _Column
        End Get
    End Property

    Public Sub New(col As DisplayColumn, engine As EngineContext)
        _Column = col
    End Sub

End Class
