' Holds two optional per-point chart callbacks: one maps a data item to a colour or Nothing, and
' one rewrites a point's crosshair tooltip from its item and original text.
Imports System.Windows.Media

Namespace Sydadex.Etl.View

    Public Class EtlChartSeriesPointCustomization

        Public Property ColorChooser As SeriesPointColorChooser

        Public Property CrosshairToolTipModifier As SeriesPointCrosshairToolTipModifier

        Public Delegate Function SeriesPointColorChooser(item As Object) As Color?

        Public Delegate Function SeriesPointCrosshairToolTipModifier(item As Object, originalToolTip As String) As String
    End Class
End Namespace
