' A content control that rebuilds its editor whenever Target, Binding or ReadOnly changes, reading
' the named property of Target by reflection. All three dependency properties share OnChanged, so
' they can be set in any order; content stays empty until Target is set and Binding is non-empty.
' A Boolean property gets a check box, anything else a labelled text box, both bound to the
' property and editable only when it can be written.
Imports System.Windows.Data

''' <summary>
''' Edits one property of an object in place: Target is the object, Binding the name of its property; a check box
''' for a Boolean property, else a text box, labelled with the name. ReadOnly shows the value without editing it.
''' </summary>
Public Class [Property]
    Inherits ContentControl

    Public Shared ReadOnly TargetProperty As DependencyProperty = DependencyProperty.Register(NameOf(Target), GetType(Object), GetType([Property]), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
    Public Shared ReadOnly BindingProperty As DependencyProperty = DependencyProperty.Register(NameOf(Binding), GetType(String), GetType([Property]), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
    Public Shared ReadOnly ReadOnlyProperty As DependencyProperty = DependencyProperty.Register(NameOf([ReadOnly]), GetType(Boolean), GetType([Property]), New FrameworkPropertyMetadata(False, AddressOf OnChanged))

    Public Property Target As Object
        Get
            Return GetValue(TargetProperty)
        End Get
        Set(value As Object)
            SetValue(TargetProperty, value)
        End Set
    End Property

    Public Property Binding As String
        Get
            Return GetValue(BindingProperty)
        End Get
        Set(value As String)
            SetValue(BindingProperty, value)
        End Set
    End Property

    Public Property [ReadOnly] As Boolean
        Get
            Return GetValue(ReadOnlyProperty)
        End Get
        Set(value As Boolean)
            SetValue(ReadOnlyProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Every change throws away the old editor and its binding and builds a fresh one from the
    ''' current values.
    ''' </summary>
    Private Shared Sub OnChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        DirectCast(d, [Property]).Build()
    End Sub

    Private Sub Build()
        If Target Is Nothing OrElse String.IsNullOrEmpty(Binding) Then
            Content = Nothing
            Return
        End If
        ' GetProperty looks up a public property on Target's runtime type; an unknown name leaves
        ' info Nothing, which takes the text box path with a one-way, read-only binding.
        Dim info = Target.GetType.GetProperty(Binding)
        ' Writing needs all three: ReadOnly off, the property found, and a setter; e.g. a property
        ' with only a getter stays one-way even with ReadOnly False.
        Dim canWrite = Not [ReadOnly] AndAlso info IsNot Nothing AndAlso info.CanWrite
        Dim b As New System.Windows.Data.Binding(Binding) With {.Source = Target, .Mode = If(canWrite, BindingMode.TwoWay, BindingMode.OneWay)}
        Dim editor As FrameworkElement
        ' The check box path is taken only for a property typed exactly Boolean, so a nullable
        ' Boolean gets a text box.
        If info IsNot Nothing AndAlso info.PropertyType Is GetType(Boolean) Then
            Dim check As New CheckBox With {.Content = Binding, .IsEnabled = canWrite, .VerticalAlignment = VerticalAlignment.Center}
            check.SetBinding(CheckBox.IsCheckedProperty, b)
            editor = check
        Else
            Dim panel As New StackPanel With {.Orientation = Orientation.Horizontal}
            Dim box As New TextBox With {.IsReadOnly = Not canWrite, .MinWidth = 100}
            box.SetBinding(TextBox.TextProperty, b)
            panel.Children.Add(New TextBlock With {.Text = Binding, .Margin = New Thickness(0, 0, 5, 0), .VerticalAlignment = VerticalAlignment.Center})
            panel.Children.Add(box)
            editor = panel
        End If
        Content = editor
    End Sub

End Class
