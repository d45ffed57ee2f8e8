' Draws a catalog icon as a rounded book rectangle with a spine strip over its left edge, on a 50
' by 55 canvas that the Viewbox scales. Its four dependency properties share one change callback
' that re-runs Aplicar, which pushes the fill, the opacity and the drop shadow onto the shapes.
' The constructor calls Aplicar once so the defaults (white fill, full opacity, no shadow) show
' from the start.
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Windows.Shapes

Namespace Paneles

    ''' <summary>
    ''' The icon of a catalog, drawn to its size: a book (Fill) with its spine, with a drop shadow (ShadowColor,
    ''' ShadowSize) and an opacity (Opacidad).
    ''' </summary>
    Public Class IconoCatalogo
        Inherits Viewbox

        Public Shared ReadOnly FillProperty As DependencyProperty = DependencyProperty.Register(NameOf(Fill), GetType(Brush), GetType(IconoCatalogo), New FrameworkPropertyMetadata(Brushes.White, AddressOf OnChanged))
        Public Shared ReadOnly OpacidadProperty As DependencyProperty = DependencyProperty.Register(NameOf(Opacidad), GetType(Double), GetType(IconoCatalogo), New FrameworkPropertyMetadata(1.0, AddressOf OnChanged))
        Public Shared ReadOnly ShadowColorProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShadowColor), GetType(Color), GetType(IconoCatalogo), New FrameworkPropertyMetadata(Colors.Black, AddressOf OnChanged))
        Public Shared ReadOnly ShadowSizeProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShadowSize), GetType(Double), GetType(IconoCatalogo), New FrameworkPropertyMetadata(0.0, AddressOf OnChanged))

        Private ReadOnly Libro As New Rectangle With {.Width = 40, .Height = 50, .RadiusX = 3, .RadiusY = 3, .Stroke = Brushes.DimGray, .StrokeThickness = 2}
        Private ReadOnly Lomo As New Rectangle With {.Width = 6, .Height = 50, .Fill = Brushes.DimGray}

        Public Sub New()
            Dim lienzo As New Canvas With {.Width = 50, .Height = 55}
            ' Book and spine share the same left offset of 5. The spine is added after the book,
            ' so it is drawn on top of the book's left edge.
            Canvas.SetLeft(Libro, 5)
            Canvas.SetLeft(Lomo, 5)
            lienzo.Children.Add(Libro)
            lienzo.Children.Add(Lomo)
            Child = lienzo
            Aplicar()
        End Sub

        Public Property Fill As Brush
            Get
                Return GetValue(FillProperty)
            End Get
            Set(value As Brush)
                SetValue(FillProperty, value)
            End Set
        End Property

        Public Property Opacidad As Double
            Get
                Return GetValue(OpacidadProperty)
            End Get
            Set(value As Double)
                SetValue(OpacidadProperty, value)
            End Set
        End Property

        Public Property ShadowColor As Color
            Get
                Return GetValue(ShadowColorProperty)
            End Get
            Set(value As Color)
                SetValue(ShadowColorProperty, value)
            End Set
        End Property

        Public Property ShadowSize As Double
            Get
                Return GetValue(ShadowSizeProperty)
            End Get
            Set(value As Double)
                SetValue(ShadowSizeProperty, value)
            End Set
        End Property

        Private Shared Sub OnChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, IconoCatalogo).Aplicar()
        End Sub

        Private Sub Aplicar()
            Libro.Fill = Fill
            ' Opacity is set on the whole canvas, so book, spine and shadow fade together.
            Child.Opacity = Opacidad
            ' A ShadowSize of 0 or less removes the effect. Otherwise depth and blur grow with it;
            ' for example, 4 gives a 4-unit offset and an 8-unit blur. Only the book carries the
            ' effect, not the spine.
            Libro.Effect = If(ShadowSize > 0, New DropShadowEffect With {.Color = ShadowColor, .ShadowDepth = ShadowSize, .BlurRadius = ShadowSize * 2}, Nothing)
        End Sub

    End Class

End Namespace
