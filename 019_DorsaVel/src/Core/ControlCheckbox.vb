Imports System.Windows.Data

''' <summary>
''' A check box whose Value (bound two-way by default) is its checked state; the content is its label.
''' </summary>
Public Class ControlCheckbox
    Inherits CheckBox

    Public Shared ReadOnly ValueProperty As DependencyProperty = DependencyProperty.Register(NameOf(Value), GetType(Boolean), GetType(ControlCheckbox),
        New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

    Public Sub New()
        SetBinding(IsCheckedProperty, New Binding(NameOf(Value)) With {.Source = Me, .Mode = BindingMode.TwoWay})
    End Sub

    Public Property Value As Boolean
        Get
            Return GetValue(ValueProperty)
        End Get
        Set(value As Boolean)
            SetValue(ValueProperty, value)
        End Set
    End Property

End Class
