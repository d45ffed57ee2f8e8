' Shows a wrapping text with a button docked at its right, whose icon, caption, command and
' parameter all come from the control's own dependency properties. The inner elements are built
' once in the constructor and bound with Source = Me, so setting any property later, in code or
' XAML, updates them without rebuilding anything. The button is added before the text, so the
' DockPanel gives it the right edge and the text, as last child, fills the remaining width.
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media

Namespace Paneles

    ''' <summary>
    ''' A text (Texto) with a button beside it (TextoBoton, IconoBoton) that runs Command with CommandParameter.
    ''' </summary>
    Public Class TextoConBoton
        Inherits DockPanel

        ''' <summary>
        ''' These properties are registered without metadata, so each defaults to Nothing and has no
        ''' change callback; the bindings made in the constructor are what carry values to the inner
        ''' elements.
        ''' </summary>
        Public Shared ReadOnly TextoProperty As DependencyProperty = DependencyProperty.Register(NameOf(Texto), GetType(String), GetType(TextoConBoton))
        Public Shared ReadOnly TextoBotonProperty As DependencyProperty = DependencyProperty.Register(NameOf(TextoBoton), GetType(String), GetType(TextoConBoton))
        Public Shared ReadOnly IconoBotonProperty As DependencyProperty = DependencyProperty.Register(NameOf(IconoBoton), GetType(ImageSource), GetType(TextoConBoton))
        Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(Command), GetType(ICommand), GetType(TextoConBoton))
        Public Shared ReadOnly CommandParameterProperty As DependencyProperty = DependencyProperty.Register(NameOf(CommandParameter), GetType(Object), GetType(TextoConBoton))

        Public Sub New()
            ' The explicit size keeps a 16 by 16 space for the icon even when IconoBoton is
            ' Nothing, so the caption stays in the same place.
            Dim icono As New System.Windows.Controls.Image With {.Width = 16, .Height = 16, .Margin = New Thickness(0, 0, 3, 0)}
            icono.SetBinding(System.Windows.Controls.Image.SourceProperty, New Binding(NameOf(IconoBoton)) With {.Source = Me})
            Dim caption As New TextBlock
            caption.SetBinding(TextBlock.TextProperty, New Binding(NameOf(TextoBoton)) With {.Source = Me})
            Dim header As New StackPanel With {.Orientation = Orientation.Horizontal}
            header.Children.Add(icono)
            header.Children.Add(caption)
            ' Aligned to the top, the button stays beside the first line when the text wraps onto
            ' several lines.
            Dim boton As New Button With {.Content = header, .Margin = New Thickness(5, 0, 0, 0), .VerticalAlignment = VerticalAlignment.Top}
            ' Forwarding Command lets the bound command's CanExecute enable or disable the button,
            ' as WPF buttons do for any command.
            boton.SetBinding(Button.CommandProperty, New Binding(NameOf(Command)) With {.Source = Me})
            boton.SetBinding(Button.CommandParameterProperty, New Binding(NameOf(CommandParameter)) With {.Source = Me})
            DockPanel.SetDock(boton, Dock.Right)
            Dim texto As New TextBlock With {.TextWrapping = TextWrapping.Wrap}
            texto.SetBinding(TextBlock.TextProperty, New Binding(NameOf(Texto)) With {.Source = Me})
            ' The button must be added first: the DockPanel fills the remaining space with its
            ' last child, here the text.
            Children.Add(boton)
            Children.Add(texto)
        End Sub

        Public Property Texto As String
            Get
                Return GetValue(TextoProperty)
            End Get
            Set(value As String)
                SetValue(TextoProperty, value)
            End Set
        End Property

        Public Property TextoBoton As String
            Get
                Return GetValue(TextoBotonProperty)
            End Get
            Set(value As String)
                SetValue(TextoBotonProperty, value)
            End Set
        End Property

        Public Property IconoBoton As ImageSource
            Get
                Return GetValue(IconoBotonProperty)
            End Get
            Set(value As ImageSource)
                SetValue(IconoBotonProperty, value)
            End Set
        End Property

        Public Property Command As ICommand
            Get
                Return GetValue(CommandProperty)
            End Get
            Set(value As ICommand)
                SetValue(CommandProperty, value)
            End Set
        End Property

        Public Property CommandParameter As Object
            Get
                Return GetValue(CommandParameterProperty)
            End Get
            Set(value As Object)
                SetValue(CommandParameterProperty, value)
            End Set
        End Property

    End Class

End Namespace
