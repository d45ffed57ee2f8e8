Imports System.Windows.Media

Namespace Paneles

    ''' <summary>
    ''' Small icons drawn in code, taken by the XAML through x:Static.
    ''' </summary>
    Public Module Iconos

        ''' <summary>
        ''' A small magnifying glass (look into a detail: a subquery, an exception).
        ''' </summary>
        Public ReadOnly Property Enano As ImageSource = CreateEnano()

        Private Function CreateEnano() As ImageSource
            Dim pen As New Pen(Brushes.DimGray, 2)
            Dim g As New GeometryGroup
            g.Children.Add(New EllipseGeometry(New Point(6, 6), 4.5, 4.5))
            g.Children.Add(New LineGeometry(New Point(9.5, 9.5), New Point(15, 15)))
            Dim img As New DrawingImage(New GeometryDrawing(Nothing, pen, g))
            img.Freeze()
            Return img
        End Function

    End Module

End Namespace
