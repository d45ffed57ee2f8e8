' Draws an update icon as two paths on a fixed 32 by 32 canvas that the Viewbox scales to the
' control's size. Fill and CornerRadius are dependency properties whose shared change callback
' re-runs Aplicar, which copies the brush onto both paths and picks the stroke caps. The
' constructor calls Aplicar once so the defaults show before any property changes.
Imports System.Windows.Media
Imports System.Windows.Shapes

Namespace Paneles

    ''' <summary>
    ''' The icon "update": a circular arrow drawn in Fill to its size; CornerRadius rounds the ends of its stroke.
    ''' </summary>
    Public Class IconoActualizar
        Inherits Viewbox

        Public Shared ReadOnly FillProperty As DependencyProperty = DependencyProperty.Register(NameOf(Fill), GetType(Brush), GetType(IconoActualizar), New FrameworkPropertyMetadata(Brushes.Black, AddressOf OnChanged))
        Public Shared ReadOnly CornerRadiusProperty As DependencyProperty = DependencyProperty.Register(NameOf(CornerRadius), GetType(Double), GetType(IconoActualizar), New FrameworkPropertyMetadata(0.0, AddressOf OnChanged))

        ''' <summary>
        ''' The arc is stroked, not filled, in Fill. Its coordinates live in the 32-unit canvas
        ''' space, so resizing the control never needs them changed.
        ''' </summary>
        Private ReadOnly Arco As New Shapes.Path With {.StrokeThickness = 3, .Data = Geometry.Parse("M 20,6 A 10,10 0 1 0 26,16")}
        Private ReadOnly Punta As New Shapes.Path With {.Data = Geometry.Parse("M 16,1 L 24,6 L 16,11 Z")}

        Public Sub New()
            Dim lienzo As New Canvas With {.Width = 32, .Height = 32}
            lienzo.Children.Add(Arco)
            lienzo.Children.Add(Punta)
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

        Public Property CornerRadius As Double
            Get
                Return GetValue(CornerRadiusProperty)
            End Get
            Set(value As Double)
                SetValue(CornerRadiusProperty, value)
            End Set
        End Property

        Private Shared Sub OnChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, IconoActualizar).Aplicar()
        End Sub

        Private Sub Aplicar()
            Arco.Stroke = Fill
            Punta.Fill = Fill
            ' CornerRadius acts only as a switch. Any positive value rounds both ends of the arc's
            ' stroke, and its size is not otherwise used.
            Dim cap = If(CornerRadius > 0, PenLineCap.Round, PenLineCap.Flat)
            Arco.StrokeStartLineCap = cap
            Arco.StrokeEndLineCap = cap
        End Sub

    End Class

End Namespace
