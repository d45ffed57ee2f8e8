' Compile-only stand-in for the DevExpress WPF controls, written from the callers (DorsaVel.Reports' panel layer: ChartFactory,
' DataPanelControl, Exportacion); not the vendor's code. Printing and layout persistence are the vendor's renderer: they do nothing here.
Imports System.IO
Imports System.Windows

Namespace DevExpress.Xpf.Charts
    Partial Public Class XYDiagram2D
        Public Shared ReadOnly RotatedProperty As DependencyProperty = DependencyProperty.Register("Rotated", GetType(Boolean), GetType(XYDiagram2D))
        Public Property Rotated As Boolean
            Get
                Return GetValue(RotatedProperty)
            End Get
            Set(value As Boolean)
                SetValue(RotatedProperty, value)
            End Set
        End Property
    End Class

    Partial Public Class CrosshairElementGroup
        Public Property HeaderElement As CrosshairGroupHeaderElement = New CrosshairGroupHeaderElement
    End Class

    Public Class CrosshairGroupHeaderElement
        Public Property Text As String
    End Class

    Partial Public Class PredefinedPalette
        Public ReadOnly Property Colors As New List(Of System.Windows.Media.Color)
        Default Public ReadOnly Property Item(index As Integer) As System.Windows.Media.Color
            Get
                Return If(Colors.Count = 0, System.Windows.Media.Colors.Gray, Colors(index Mod Colors.Count))
            End Get
        End Property
    End Class

    Public Class SimpleDiagram2D
        Inherits Diagram
    End Class

    Public Class FunnelDiagram2D
        Inherits Diagram
    End Class

    Public Class BarStackedSeries2D
        Inherits BarSideBySideSeries2D
    End Class

    Public Class BarFullStackedSeries2D
        Inherits BarSideBySideSeries2D
    End Class

    Public Class AreaStackedSeries2D
        Inherits AreaSeries2D
    End Class

    Public Class AreaFullStackedSeries2D
        Inherits AreaSeries2D
    End Class

    Public Class SplineAreaSeries2D
        Inherits AreaSeries2D
    End Class

    Public Class StepAreaSeries2D
        Inherits AreaSeries2D
    End Class

    Public Class SplineSeries2D
        Inherits LineSeries2D
    End Class

    Public Class StepLineSeries2D
        Inherits LineSeries2D
    End Class

    Public Class PointSeries2D
        Inherits XYSeries2D
    End Class

    Public Class DonutSeries2D
        Inherits PieSeries2D
    End Class

    Public Class StockSeries2D
        Inherits FinancialSeries2D
    End Class

    Public Class CandleStickSeries2D
        Inherits FinancialSeries2D
    End Class
End Namespace

Namespace DevExpress.Xpf.Grid
    Partial Public Class DataViewBase
        Public Event ShowGridMenu As GridMenuEventHandler
    End Class

    Partial Public Class GridControl
        ''' <summary>
        ''' Saving and restoring do nothing in this stub, so the stream is neither written nor read.
        ''' DevExpress writes the grid's layout to the stream and restores it from the stream.
        ''' </summary>
        Public Sub SaveLayoutToStream(stream As Stream)
        End Sub
        Public Sub RestoreLayoutFromStream(stream As Stream)
        End Sub
    End Class
End Namespace

Namespace DevExpress.Xpf.Printing
    Partial Public Class LinkBase
        ''' <summary>
        ''' Each export method here has an empty body, so no file is created at filePath. In
        ''' DevExpress these methods write the link's document in the named format.
        ''' </summary>
        Public Sub ExportToPdf(filePath As String)
        End Sub
        Public Sub ExportToRtf(filePath As String)
        End Sub
        Public Sub ExportToCsv(filePath As String)
        End Sub
        Public Sub ExportToHtml(filePath As String)
        End Sub
        Public Sub ExportToXlsx(filePath As String)
        End Sub
        Public Sub ExportToImage(filePath As String)
        End Sub
        Public Sub ExportToXps(filePath As String)
        End Sub
    End Class

    ''' <summary>The printable document of one control (grid, chart) or of any element.</summary>
    Public Class PrintableControlLink
        Inherits TemplatedLink
        Public Sub New(control As FrameworkElement)
        End Sub
        Public Property DocumentName As String
    End Class

    Public Class PrintHelper
        ''' <summary>
        ''' No preview window opens in this stub, unlike DevExpress.
        ''' </summary>
        Public Shared Sub ShowPrintPreviewDialog(owner As Window, link As LinkBase)
        End Sub
    End Class
End Namespace
