Imports System.Windows.Data

''' <summary>
''' Templates the panels take through x:Static to show a bar of tasks (the command nodes of a view).
''' </summary>
Public Module Tareas

    ''' <summary>
    ''' The items side by side, wrapping to the next line.
    ''' </summary>
    Public ReadOnly Property WrapPanelLayoutTemplate As New ItemsPanelTemplate(New FrameworkElementFactory(GetType(WrapPanel)))

    ''' <summary>
    ''' A task: a link-like button with the node's (or command's) icon and text that runs its command.
    ''' </summary>
    Public ReadOnly Property PathDataTemplate As DataTemplate = CreatePathDataTemplate()

    Private Function CreatePathDataTemplate() As DataTemplate
        Dim boton As New FrameworkElementFactory(GetType(Button))
        boton.SetValue(Button.MarginProperty, New Thickness(3))
        boton.SetValue(Button.PaddingProperty, New Thickness(5, 2, 5, 2))
        boton.SetBinding(Button.CommandProperty, New Binding(NameOf(Nodo.ComandoDobleClick)))
        boton.SetBinding(Button.CommandParameterProperty, New Binding())
        Dim panel As New FrameworkElementFactory(GetType(StackPanel))
        panel.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal)
        Dim img As New FrameworkElementFactory(GetType(System.Windows.Controls.Image))
        img.SetValue(System.Windows.Controls.Image.WidthProperty, 16.0)
        img.SetValue(System.Windows.Controls.Image.HeightProperty, 16.0)
        img.SetBinding(System.Windows.Controls.Image.SourceProperty, New Binding(NameOf(Nodo.Icono)))
        Dim text As New FrameworkElementFactory(GetType(TextBlock))
        text.SetValue(TextBlock.MarginProperty, New Thickness(3, 0, 0, 0))
        text.SetBinding(TextBlock.TextProperty, New Binding(NameOf(Nodo.Texto)))
        panel.AppendChild(img)
        panel.AppendChild(text)
        boton.AppendChild(panel)
        Return New DataTemplate With {.VisualTree = boton}
    End Function

End Module
