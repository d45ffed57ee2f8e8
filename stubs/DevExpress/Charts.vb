' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace DevExpress.Xpf.Charts
    Public Enum ElementSelectionMode
        None
        [Single]
        Multiple
    End Enum
    Public Enum ScaleType
        Auto
        Qualitative
        Numerical
        DateTime
    End Enum
    ''' <summary>
    ''' LeftOutside, which DevExpress defines, is absent here, so the members' numbers do not match
    ''' the library's.
    ''' </summary>
    Public Enum HorizontalPosition
        Left
        Center
        Right
        RightOutside
    End Enum
    ''' <summary>
    ''' BottomOutside, which DevExpress defines, is absent here.
    ''' </summary>
    Public Enum VerticalPosition
        Top
        TopOutside
        Center
        Bottom
    End Enum
    Public Class ChartElement
        Inherits Control
    End Class

    Public Class PredefinedPalette
        Inherits DependencyObject
    End Class

    Public Class ChartControl
        Inherits Control
        Public Shared ReadOnly DiagramProperty As DependencyProperty = DependencyProperty.Register("Diagram", GetType(Diagram), GetType(ChartControl))
        Public Property Diagram As Diagram
            Get
                Return GetValue(DiagramProperty)
            End Get
            Set(value As Diagram)
                SetValue(DiagramProperty, value)
            End Set
        End Property
        Public Shared ReadOnly LegendProperty As DependencyProperty = DependencyProperty.Register("Legend", GetType(Legend), GetType(ChartControl))
        Public Property Legend As Legend
            Get
                Return GetValue(LegendProperty)
            End Get
            Set(value As Legend)
                SetValue(LegendProperty, value)
            End Set
        End Property
        Public Shared ReadOnly PaletteProperty As DependencyProperty = DependencyProperty.Register("Palette", GetType(PredefinedPalette), GetType(ChartControl))
        Public Property Palette As PredefinedPalette
            Get
                Return GetValue(PaletteProperty)
            End Get
            Set(value As PredefinedPalette)
                SetValue(PaletteProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Assigning a data source builds no series points in this stub, so Points stays empty
        ''' unless callers add to it. DevExpress creates points from the source through
        ''' ArgumentDataMember and ValueDataMember.
        ''' </summary>
        Public Shared ReadOnly DataSourceProperty As DependencyProperty = DependencyProperty.Register("DataSource", GetType(Object), GetType(ChartControl))
        Public Property DataSource As Object
            Get
                Return GetValue(DataSourceProperty)
            End Get
            Set(value As Object)
                SetValue(DataSourceProperty, value)
            End Set
        End Property
        Public Shared ReadOnly CrosshairEnabledProperty As DependencyProperty = DependencyProperty.Register("CrosshairEnabled", GetType(Nullable(Of Boolean)), GetType(ChartControl))
        Public Property CrosshairEnabled As Nullable(Of Boolean)
            Get
                Return GetValue(CrosshairEnabledProperty)
            End Get
            Set(value As Nullable(Of Boolean))
                SetValue(CrosshairEnabledProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ShowCrosshairLinesProperty As DependencyProperty = DependencyProperty.Register("ShowCrosshairLines", GetType(Boolean), GetType(ChartControl))
        Public Property ShowCrosshairLines As Boolean
            Get
                Return GetValue(ShowCrosshairLinesProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowCrosshairLinesProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SelectionModeProperty As DependencyProperty = DependencyProperty.Register("SelectionMode", GetType(ElementSelectionMode), GetType(ChartControl))
        Public Property SelectionMode As ElementSelectionMode
            Get
                Return GetValue(SelectionModeProperty)
            End Get
            Set(value As ElementSelectionMode)
                SetValue(SelectionModeProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SelectedItemsProperty As DependencyProperty = DependencyProperty.Register("SelectedItems", GetType(IList), GetType(ChartControl))
        Public Property SelectedItems As IList
            Get
                Return GetValue(SelectedItemsProperty)
            End Get
            Set(value As IList)
                SetValue(SelectedItemsProperty, value)
            End Set
        End Property
        Public ReadOnly Property Titles As ObservableCollection(Of Title) = New ObservableCollection(Of Title)
        ''' <summary>
        ''' Nothing in this stub raises either event, because it draws nothing. DevExpress raises
        ''' them while rendering points and the crosshair, so handlers attached by callers never run
        ''' here.
        ''' </summary>
        Public Event CustomDrawSeriesPoint As CustomDrawSeriesPointEventHandler
        Public Event CustomDrawCrosshair As CustomDrawCrosshairEventHandler
    End Class

    Public Class Legend
        Inherits ChartElement
        Public Shared ReadOnly HorizontalPositionProperty As DependencyProperty = DependencyProperty.Register("HorizontalPosition", GetType(HorizontalPosition), GetType(Legend))
        Public Property HorizontalPosition As HorizontalPosition
            Get
                Return GetValue(HorizontalPositionProperty)
            End Get
            Set(value As HorizontalPosition)
                SetValue(HorizontalPositionProperty, value)
            End Set
        End Property
        Public Shared ReadOnly VerticalPositionProperty As DependencyProperty = DependencyProperty.Register("VerticalPosition", GetType(VerticalPosition), GetType(Legend))
        Public Property VerticalPosition As VerticalPosition
            Get
                Return GetValue(VerticalPositionProperty)
            End Get
            Set(value As VerticalPosition)
                SetValue(VerticalPositionProperty, value)
            End Set
        End Property
    End Class

    Public Class Title
        Inherits ContentControl
        Public Shared ReadOnly DockProperty As DependencyProperty = DependencyProperty.Register("Dock", GetType(Dock), GetType(Title))
        Public Property Dock As Dock
            Get
                Return GetValue(DockProperty)
            End Get
            Set(value As Dock)
                SetValue(DockProperty, value)
            End Set
        End Property
    End Class

    Public Class PieTotalLabel
        Inherits ContentControl
    End Class

    ''' <summary>Series of a diagram; AddRange as the callers fill it.</summary>
    Public Class SeriesCollection
        Inherits ObservableCollection(Of Series)
        Public Sub AddRange(items As IEnumerable(Of Series))
            For Each entry In items
                Add(entry)
            Next
        End Sub
        Public Sub BeginInit()
        End Sub
        Public Sub EndInit()
        End Sub
    End Class

    Public Class Diagram
        Inherits ChartElement
        Public ReadOnly Property Series As SeriesCollection = New SeriesCollection
    End Class

    Public Class XYDiagram2D
        Inherits Diagram
        Public Shared ReadOnly AxisXProperty As DependencyProperty = DependencyProperty.Register("AxisX", GetType(AxisX2D), GetType(XYDiagram2D))
        Public Property AxisX As AxisX2D
            Get
                Return GetValue(AxisXProperty)
            End Get
            Set(value As AxisX2D)
                SetValue(AxisXProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AxisYProperty As DependencyProperty = DependencyProperty.Register("AxisY", GetType(AxisY2D), GetType(XYDiagram2D))
        Public Property AxisY As AxisY2D
            Get
                Return GetValue(AxisYProperty)
            End Get
            Set(value As AxisY2D)
                SetValue(AxisYProperty, value)
            End Set
        End Property
        Public ReadOnly Property SecondaryAxesY As ObservableCollection(Of SecondaryAxisY2D) = New ObservableCollection(Of SecondaryAxisY2D)
        Public ReadOnly Property ActualAxisX As AxisX2D
            Get
                If AxisX Is Nothing Then AxisX = New AxisX2D
                Return AxisX
            End Get
        End Property
        Public ReadOnly Property ActualAxisY As AxisY2D
            Get
                If AxisY Is Nothing Then AxisY = New AxisY2D
                Return AxisY
            End Get
        End Property
        Public Shared ReadOnly SeriesAxisYProperty As DependencyProperty = DependencyProperty.RegisterAttached("SeriesAxisY", GetType(AxisY2D), GetType(XYDiagram2D))
        Public Shared Function GetSeriesAxisY(element As DependencyObject) As AxisY2D
            Return element.GetValue(SeriesAxisYProperty)
        End Function
        Public Shared Sub SetSeriesAxisY(element As DependencyObject, value As AxisY2D)
            element.SetValue(SeriesAxisYProperty, value)
        End Sub
    End Class

    Public Class AxisLabel
        Inherits ChartElement
        Public Shared ReadOnly TextPatternProperty As DependencyProperty = DependencyProperty.Register("TextPattern", GetType(String), GetType(AxisLabel))
        Public Property TextPattern As String
            Get
                Return GetValue(TextPatternProperty)
            End Get
            Set(value As String)
                SetValue(TextPatternProperty, value)
            End Set
        End Property
    End Class

    Public Class AxisBase
        Inherits ChartElement
        Public Shared ReadOnly LabelProperty As DependencyProperty = DependencyProperty.Register("Label", GetType(AxisLabel), GetType(AxisBase))
        Public Property Label As AxisLabel
            Get
                Return GetValue(LabelProperty)
            End Get
            Set(value As AxisLabel)
                SetValue(LabelProperty, value)
            End Set
        End Property
        Public Shared ReadOnly TitleProperty As DependencyProperty = DependencyProperty.Register("Title", GetType(AxisTitle), GetType(AxisBase))
        Public Property Title As AxisTitle
            Get
                Return GetValue(TitleProperty)
            End Get
            Set(value As AxisTitle)
                SetValue(TitleProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ReverseProperty As DependencyProperty = DependencyProperty.Register("Reverse", GetType(Boolean), GetType(AxisBase))
        Public Property Reverse As Boolean
            Get
                Return GetValue(ReverseProperty)
            End Get
            Set(value As Boolean)
                SetValue(ReverseProperty, value)
            End Set
        End Property
        Public Shared ReadOnly WholeRangeProperty As DependencyProperty = DependencyProperty.Register("WholeRange", GetType(Range), GetType(AxisBase))
        Public Property WholeRange As Range
            Get
                Return GetValue(WholeRangeProperty)
            End Get
            Set(value As Range)
                SetValue(WholeRangeProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Here this returns the WholeRange object itself, created empty on first read and kept in
        ''' WholeRange. Its minimum and maximum are therefore only what callers stored. DevExpress
        ''' fills the actual range from the plotted data.
        ''' </summary>
        Public ReadOnly Property ActualWholeRange As Range
            Get
                If WholeRange Is Nothing Then WholeRange = New Range
                Return WholeRange
            End Get
        End Property
    End Class

    Public Class Axis2D
        Inherits AxisBase
    End Class

    Public Class AxisX2D
        Inherits Axis2D
    End Class

    Public Class AxisY2D
        Inherits Axis2D
    End Class

    Public Class SecondaryAxisY2D
        Inherits AxisY2D
    End Class

    Public Class AxisTitle
        Inherits ContentControl
    End Class

    Public Class Range
        Inherits FrameworkElement
        Public Shared ReadOnly MinValueProperty As DependencyProperty = DependencyProperty.Register("MinValue", GetType(Object), GetType(Range))
        Public Property MinValue As Object
            Get
                Return GetValue(MinValueProperty)
            End Get
            Set(value As Object)
                SetValue(MinValueProperty, value)
            End Set
        End Property
        Public Shared ReadOnly MaxValueProperty As DependencyProperty = DependencyProperty.Register("MaxValue", GetType(Object), GetType(Range))
        Public Property MaxValue As Object
            Get
                Return GetValue(MaxValueProperty)
            End Get
            Set(value As Object)
                SetValue(MaxValueProperty, value)
            End Set
        End Property
        Public Property IsAuto As Boolean
        Public Sub SetAuto()
            IsAuto = True
        End Sub
        ''' <summary>
        ''' SetAuto below only flips IsAuto back and keeps the MinValue and MaxValue stored here.
        ''' Nothing recomputes the range from the data, as DevExpress does for an automatic range.
        ''' </summary>
        Public Sub SetMinMaxValues(min As Object, max As Object)
            MinValue = min
            MaxValue = max
            IsAuto = False
        End Sub
    End Class

    Public Class SeriesPoint
        Inherits DependencyObject
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Every argument becomes a string here, for example a date becomes its ToString text.
        ''' DateTimeArgument, NumericalArgument and ActualArgument stay unset. DevExpress has
        ''' separate constructors for text, numeric and date arguments that keep the argument's
        ''' kind.
        ''' </summary>
        Public Sub New(argument As Object, value As Double)
            Me.Argument = Convert.ToString(argument)
            Me.Value = value
        End Sub
        Public Property Argument As String
        Public Property Value As Double
        Public Property Tag As Object
        Public Property ToolTipHint As Object
        Public Property ActualArgument As Object
        Public Property DateTimeArgument As DateTime
        Public Property NumericalArgument As Double
    End Class

    Public Class Series
        Inherits ChartElement
        Public ReadOnly Property Points As ObservableCollection(Of SeriesPoint) = New ObservableCollection(Of SeriesPoint)
        Public Shared ReadOnly DisplayNameProperty As DependencyProperty = DependencyProperty.Register("DisplayName", GetType(String), GetType(Series))
        Public Property DisplayName As String
            Get
                Return GetValue(DisplayNameProperty)
            End Get
            Set(value As String)
                SetValue(DisplayNameProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ArgumentDataMemberProperty As DependencyProperty = DependencyProperty.Register("ArgumentDataMember", GetType(String), GetType(Series))
        Public Property ArgumentDataMember As String
            Get
                Return GetValue(ArgumentDataMemberProperty)
            End Get
            Set(value As String)
                SetValue(ArgumentDataMemberProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ValueDataMemberProperty As DependencyProperty = DependencyProperty.Register("ValueDataMember", GetType(String), GetType(Series))
        Public Property ValueDataMember As String
            Get
                Return GetValue(ValueDataMemberProperty)
            End Get
            Set(value As String)
                SetValue(ValueDataMemberProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ArgumentScaleTypeProperty As DependencyProperty = DependencyProperty.Register("ArgumentScaleType", GetType(ScaleType), GetType(Series))
        Public Property ArgumentScaleType As ScaleType
            Get
                Return GetValue(ArgumentScaleTypeProperty)
            End Get
            Set(value As ScaleType)
                SetValue(ArgumentScaleTypeProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Nothing derives this value from ArgumentScaleType or the points in this stub. It
        ''' therefore stays at Auto, the enum's zero value, unless a caller sets it. In DevExpress
        ''' it is read-only and computed by the chart.
        ''' </summary>
        Public Shared ReadOnly ActualArgumentScaleTypeProperty As DependencyProperty = DependencyProperty.Register("ActualArgumentScaleType", GetType(ScaleType), GetType(Series))
        Public Property ActualArgumentScaleType As ScaleType
            Get
                Return GetValue(ActualArgumentScaleTypeProperty)
            End Get
            Set(value As ScaleType)
                SetValue(ActualArgumentScaleTypeProperty, value)
            End Set
        End Property
        Public Shared ReadOnly LabelProperty As DependencyProperty = DependencyProperty.Register("Label", GetType(Object), GetType(Series))
        Public Property Label As Object
            Get
                Return GetValue(LabelProperty)
            End Get
            Set(value As Object)
                SetValue(LabelProperty, value)
            End Set
        End Property
        Public Shared ReadOnly LegendTextPatternProperty As DependencyProperty = DependencyProperty.Register("LegendTextPattern", GetType(String), GetType(Series))
        Public Property LegendTextPattern As String
            Get
                Return GetValue(LegendTextPatternProperty)
            End Get
            Set(value As String)
                SetValue(LegendTextPatternProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ToolTipPointPatternProperty As DependencyProperty = DependencyProperty.Register("ToolTipPointPattern", GetType(String), GetType(Series))
        Public Property ToolTipPointPattern As String
            Get
                Return GetValue(ToolTipPointPatternProperty)
            End Get
            Set(value As String)
                SetValue(ToolTipPointPatternProperty, value)
            End Set
        End Property
    End Class

    Public Class XYSeries
        Inherits Series
    End Class

    Public Class XYSeries2D
        Inherits XYSeries
        Public Shared ReadOnly CrosshairLabelPatternProperty As DependencyProperty = DependencyProperty.Register("CrosshairLabelPattern", GetType(String), GetType(XYSeries2D))
        Public Property CrosshairLabelPattern As String
            Get
                Return GetValue(CrosshairLabelPatternProperty)
            End Get
            Set(value As String)
                SetValue(CrosshairLabelPatternProperty, value)
            End Set
        End Property
    End Class

    Public Class AreaSeries2D
        Inherits XYSeries2D
    End Class

    Public Class LineSeries2D
        Inherits XYSeries2D
    End Class

    Public Class BarSideBySideSeries2D
        Inherits XYSeries2D
    End Class

    Public Class BubbleSeries2D
        Inherits XYSeries2D
        Public Shared ReadOnly MinSizeProperty As DependencyProperty = DependencyProperty.Register("MinSize", GetType(Double), GetType(BubbleSeries2D))
        Public Property MinSize As Double
            Get
                Return GetValue(MinSizeProperty)
            End Get
            Set(value As Double)
                SetValue(MinSizeProperty, value)
            End Set
        End Property
        Public Shared ReadOnly MaxSizeProperty As DependencyProperty = DependencyProperty.Register("MaxSize", GetType(Double), GetType(BubbleSeries2D))
        Public Property MaxSize As Double
            Get
                Return GetValue(MaxSizeProperty)
            End Get
            Set(value As Double)
                SetValue(MaxSizeProperty, value)
            End Set
        End Property
        Public Shared ReadOnly WeightProperty As DependencyProperty = DependencyProperty.RegisterAttached("Weight", GetType(Double), GetType(BubbleSeries2D))
        Public Shared Function GetWeight(element As SeriesPoint) As Double
            Return element.GetValue(WeightProperty)
        End Function
        Public Shared Sub SetWeight(element As SeriesPoint, value As Double)
            element.SetValue(WeightProperty, value)
        End Sub
    End Class

    Public Class FinancialSeries2D
        Inherits XYSeries2D
        Public Shared ReadOnly OpenValueProperty As DependencyProperty = DependencyProperty.RegisterAttached("OpenValue", GetType(Double), GetType(FinancialSeries2D))
        Public Shared Function GetOpenValue(element As SeriesPoint) As Double
            Return element.GetValue(OpenValueProperty)
        End Function
        Public Shared Sub SetOpenValue(element As SeriesPoint, value As Double)
            element.SetValue(OpenValueProperty, value)
        End Sub
        Public Shared ReadOnly HighValueProperty As DependencyProperty = DependencyProperty.RegisterAttached("HighValue", GetType(Double), GetType(FinancialSeries2D))
        Public Shared Function GetHighValue(element As SeriesPoint) As Double
            Return element.GetValue(HighValueProperty)
        End Function
        Public Shared Sub SetHighValue(element As SeriesPoint, value As Double)
            element.SetValue(HighValueProperty, value)
        End Sub
        Public Shared ReadOnly LowValueProperty As DependencyProperty = DependencyProperty.RegisterAttached("LowValue", GetType(Double), GetType(FinancialSeries2D))
        Public Shared Function GetLowValue(element As SeriesPoint) As Double
            Return element.GetValue(LowValueProperty)
        End Function
        Public Shared Sub SetLowValue(element As SeriesPoint, value As Double)
            element.SetValue(LowValueProperty, value)
        End Sub
        Public Shared ReadOnly CloseValueProperty As DependencyProperty = DependencyProperty.RegisterAttached("CloseValue", GetType(Double), GetType(FinancialSeries2D))
        Public Shared Function GetCloseValue(element As SeriesPoint) As Double
            Return element.GetValue(CloseValueProperty)
        End Function
        Public Shared Sub SetCloseValue(element As SeriesPoint, value As Double)
            element.SetValue(CloseValueProperty, value)
        End Sub
    End Class

    Public Class PieSeries2D
        Inherits Series
    End Class

    Public Class NestedDonutSeries2D
        Inherits PieSeries2D
    End Class

    Public Class FunnelSeries2D
        Inherits Series
    End Class

    Public Class CustomDrawSeriesPointEventArgs
        Inherits EventArgs
        Public Property Series As Series
        Public Property SeriesPoint As SeriesPoint
        Public Property LabelText As String
        Public Property LegendText As String
        Public Property DrawOptions As Object
    End Class

    Public Delegate Sub CustomDrawSeriesPointEventHandler(sender As Object, e As CustomDrawSeriesPointEventArgs)
    Public Class CrosshairElement
        Public Property Series As Series
        Public Property SeriesPoint As SeriesPoint
        Public Property LabelElement As CrosshairLabelElement
        Public Property Visible As Boolean
    End Class

    Public Class CrosshairLabelElement
        Public Property Text As String
        Public Property Visible As Boolean
    End Class

    Public Class CrosshairElementGroup
        Public ReadOnly Property CrosshairElements As List(Of CrosshairElement) = New List(Of CrosshairElement)
    End Class

    Public Class CustomDrawCrosshairEventArgs
        Inherits EventArgs
        Public Property Handled As Boolean
        Public ReadOnly Property CrosshairElementGroups As List(Of CrosshairElementGroup) = New List(Of CrosshairElementGroup)
        Public ReadOnly Property CrosshairElements As List(Of CrosshairElement) = New List(Of CrosshairElement)
    End Class

    Public Delegate Sub CustomDrawCrosshairEventHandler(sender As Object, e As CustomDrawCrosshairEventArgs)
End Namespace

