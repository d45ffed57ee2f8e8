' Applies a query column's display format and alias to the axes of a DevExpress chart. The base
' routines work on any AxisBase, ignore a Nothing axis, and clear the format or title when the
' column is Nothing. The diagram overloads create a missing AxisX2D or AxisY2D first, so callers
' never receive a Nothing axis. The combined routines apply format and title from the same column.
Imports System.Runtime.CompilerServices
Imports DevExpress.Xpf.Charts
Imports ValmeZo

Namespace BellaLin.View

    ''' <summary>
    ''' The axes of a chart take the format and the name of the query column they show (ChartView): the
    ''' labels follow the column's display format, the title is its alias. A Nothing column clears them.
    ''' </summary>
    Public Module ExtensionesDeEjesGrafico

        <Extension>
        Public Sub EstablecerFormatoEje(axis As AxisBase, col As QueryColumn)
            If axis Is Nothing Then Return
            Dim format = col?.StringFormat
            ' A label is created on demand so TextPattern always has an object to hold it.
            If axis.Label Is Nothing Then axis.Label = New AxisLabel
            ' For example, a StringFormat of "N2" gives "{V:N2}", where V is the axis value. An
            ' empty or missing format sets Nothing, returning the labels to the chart's default
            ' text.
            axis.Label.TextPattern = If(String.IsNullOrEmpty(format), Nothing, "{V:" & format & "}")
        End Sub

        <Extension>
        Public Sub EstablecerTituloEje(axis As AxisBase, col As QueryColumn)
            If axis Is Nothing Then Return
            ' A new AxisTitle replaces any existing one, so settings on a previous title are not
            ' kept.
            axis.Title = If(col Is Nothing, Nothing, New AxisTitle With {.Content = col.Alias})
        End Sub

        <Extension>
        Public Sub EstablecerFormatoEjeY(axis As AxisY2D, col As QueryColumn)
            ' This overload binds to AxisY2D arguments directly and forwards to the AxisBase
            ' routine unchanged.
            EstablecerFormatoEje(axis, col)
        End Sub

        Private Function EjeX(diagram As XYDiagram2D) As AxisX2D
            ' The axis is assigned before it is returned, so a later call for the title reuses the
            ' same axis that received the format.
            If diagram.AxisX Is Nothing Then diagram.AxisX = New AxisX2D
            Return diagram.AxisX
        End Function

        Private Function EjeY(diagram As XYDiagram2D) As AxisY2D
            If diagram.AxisY Is Nothing Then diagram.AxisY = New AxisY2D
            Return diagram.AxisY
        End Function

        <Extension>
        Public Sub EstablecerFormatoEjeX(diagram As XYDiagram2D, col As QueryColumn)
            EstablecerFormatoEje(EjeX(diagram), col)
        End Sub

        <Extension>
        Public Sub EstablecerFormatoEjeY(diagram As XYDiagram2D, col As QueryColumn)
            EstablecerFormatoEje(EjeY(diagram), col)
        End Sub

        <Extension>
        Public Sub EstablecerTituloEjeX(diagram As XYDiagram2D, col As QueryColumn)
            EstablecerTituloEje(EjeX(diagram), col)
        End Sub

        <Extension>
        Public Sub EstablecerTituloEjeY(diagram As XYDiagram2D, col As QueryColumn)
            EstablecerTituloEje(EjeY(diagram), col)
        End Sub

        <Extension>
        Public Sub EstablecerFormatoYTituloEjeX(diagram As XYDiagram2D, col As QueryColumn)
            ' Both calls use the same col, so a Nothing column clears the format and the title
            ' together.
            EstablecerFormatoEjeX(diagram, col)
            EstablecerTituloEjeX(diagram, col)
        End Sub

        <Extension>
        Public Sub EstablecerFormatoYTituloEjeY(diagram As XYDiagram2D, col As QueryColumn)
            EstablecerFormatoEjeY(diagram, col)
            EstablecerTituloEjeY(diagram, col)
        End Sub

    End Module

End Namespace
