' A DockPanel that hosts a TextBox and a horizontal strip of extra elements. The constructor binds
' the inner box's Text two-way, updating on each keystroke, and binds its IsReadOnly to this
' panel's properties, so callers bind to the panel rather than the box. Elements put in
' ControlButtons are copied into the strip by OnButtonsChanged whenever that collection changes.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Windows.Data

''' <summary>
''' A text box (Text bound two-way by default) with the buttons of ControlButtons at its right.
''' </summary>
Public Class ControlTextbox
    Inherits DockPanel

    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Text), GetType(String), GetType(ControlTextbox),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
    Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register(NameOf(IsReadOnly), GetType(Boolean), GetType(ControlTextbox))

    Private ReadOnly Botones As New StackPanel With {.Orientation = Orientation.Horizontal}

    Public Sub New()
        Dim box As New TextBox
        box.SetBinding(TextBox.TextProperty, New Binding(NameOf(Text)) With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
        box.SetBinding(TextBox.IsReadOnlyProperty, New Binding(NameOf(IsReadOnly)) With {.Source = Me})
        ' Botones is added before the box because a DockPanel fills its remaining space with its
        ' last child, so the text box stretches and the buttons stay at the right.
        DockPanel.SetDock(Botones, Dock.Right)
        Children.Add(Botones)
        Children.Add(box)
        AddHandler ControlButtons.CollectionChanged, AddressOf OnButtonsChanged
    End Sub

    Public Property Text As String
        Get
            Return GetValue(TextProperty)
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    Public Property IsReadOnly As Boolean
        Get
            Return GetValue(IsReadOnlyProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsReadOnlyProperty, value)
        End Set
    End Property

    Public ReadOnly Property ControlButtons As New ObservableCollection(Of UIElement)

    Private Sub OnButtonsChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        ' Any change, even a single add, rebuilds the strip from the whole collection, so its
        ' order always matches ControlButtons.
        Botones.Children.Clear()
        For Each b In ControlButtons
            Botones.Children.Add(b)
        Next
    End Sub

End Class
