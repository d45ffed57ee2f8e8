''' <summary>
''' An items control whose layout is given as a template (ItemLayoutTemplate: the panel the items are laid out in).
''' </summary>
Public Class ControlItemstControl
    Inherits ItemsControl

    Public Shared ReadOnly ItemLayoutTemplateProperty As DependencyProperty = DependencyProperty.Register(NameOf(ItemLayoutTemplate), GetType(ItemsPanelTemplate), GetType(ControlItemstControl),
        New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, ControlItemstControl).ItemsPanel = e.NewValue))

    Public Property ItemLayoutTemplate As ItemsPanelTemplate
        Get
            Return GetValue(ItemLayoutTemplateProperty)
        End Get
        Set(value As ItemsPanelTemplate)
            SetValue(ItemLayoutTemplateProperty, value)
        End Set
    End Property

End Class
