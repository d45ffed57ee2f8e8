' Describes one displayed column, with its alias, field, format, colors, sort, chart and alignment
' settings. It can be built by copying another IDisplayColumn or from a DataTable column. Copying
' from a QueryColumn takes that column's current format, its actual aggregation function and, when
' present, its list of values. A column built that way therefore reflects the query column's
' resolved state rather than its stored settings.
Imports Sydadex.Sql

<SDL("DISPLAY COLUMN", SerializationModes.NoDefaultProperties)>
<DontSerializeDefaultProperties>
Public Class DisplayColumn
    Implements IDisplayColumn

    Public Property [Alias] As String Implements IColumnBase.Alias
    Public Property FieldName As String Implements IDisplayColumn.FieldName
    Public Property Format As IFormat Implements IColumnBase.Format
    Public Property IsMeasure As Boolean = True Implements IColumnBase.IsMeasure
    Public Property BackgroundColor As NamedColor Implements IDisplayColumn.BackgroundColor
    Public Property FontProperties As IFontProperties Implements IDisplayColumn.FontProperties
    Public Property IsVisible As Boolean = True Implements IDisplayColumn.IsVisible
    Public Property SortIndex As Integer = -1 Implements IDisplayColumn.SortIndex
    Public Property SortMode As OrderMode = OrderMode.None Implements IDisplayColumn.SortMode

    Public Property AggregationFunction As AggregationTypes = AggregationTypes.Default Implements IColumnBase.AggregationFunction
    Public Property ChartSerieType As PanelType = PanelType.Undefined Implements IDisplayColumn.ChartSerieType
    Public Property ChartShowOnSecondaryAxis As Boolean Implements IDisplayColumn.ChartShowOnSecondaryAxis
    Public Property Alignment As Alignment = Alignment.Auto Implements IDisplayColumn.Alignment
    Public Property AllowHeaderFiltering As Boolean = True Implements IDisplayColumn.AllowHeaderFiltering
    Public Property ChartStack As String Implements IDisplayColumn.ChartStack

    ''' <summary>
    ''' Read-only and excluded from serialization. Only the QueryColumn copy fills it, so a
    ''' deserialized column or one built from a DataColumn has none.
    ''' </summary>
    <NoSerialize> Public ReadOnly Property ListOfValues As List(Of Object) Implements IDisplayColumn.ListOfValues
    Public ReadOnly Property HasListOfValues As Boolean Implements IColumnBase.HasListOfValues
        Get
            Return Me.ListOfValues IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Usability here depends only on visibility.
    ''' </summary>
    Public ReadOnly Property IsUsable As Boolean Implements IDisplayColumn.IsUsable
        Get
            Return Me.IsVisible
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(column As IDisplayColumn)
        Me.Alias = column.Alias
        Me.FieldName = column.FieldName
        Me.IsMeasure = column.IsMeasure
        Me.BackgroundColor = column.BackgroundColor
        Me.FontProperties = column.FontProperties
        Me.IsVisible = column.IsVisible
        Me.SortIndex = column.SortIndex
        Me.SortMode = column.SortMode
        Me.ChartSerieType = column.ChartSerieType
        Me.ChartShowOnSecondaryAxis = column.ChartShowOnSecondaryAxis
        Me.Alignment = column.Alignment
        Me.AllowHeaderFiltering = column.AllowHeaderFiltering
        Me.ChartStack = column.ChartStack
        If TypeOf column Is QueryColumn Then
            Dim queryColumn As QueryColumn = column.Cast(Of QueryColumn)
            Me.Format = queryColumn.GetCurrentFormat
            Me.AggregationFunction = queryColumn.ActualAggregationFunction
            ' The read-only property is set through its backing field. Otherwise ListOfValues
            ' stays Nothing and HasListOfValues is False.
            If queryColumn.HasListOfValues Then _ListOfValues = queryColumn.ListOfValues
        Else
            ' For other implementations the format and aggregation are copied as stored.
            Me.Format = column.Format
            Me.AggregationFunction = column.AggregationFunction
        End If
    End Sub

    ''' <summary>
    ''' Builds a column from table schema. The column name serves as both field name and alias, and
    ''' only numeric data types are treated as measures, while all other settings keep their
    ''' defaults.
    ''' </summary>
    Public Sub New(col As DataColumn)
        Me.FieldName = col.ColumnName
        Me.Alias = col.ColumnName
        Me.Format = col.DefaultFormat
        Me.IsMeasure = col.DataType.IsNumericType
    End Sub

End Class
