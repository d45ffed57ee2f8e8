' Combines a text box, a button and a popup list into one editor of a string value. The text box
' and the popup are bound back to this control's own dependency properties, so Text and
' DropDownIsOpen are the state they share. Each new non-empty value of Text is added once to the
' list, and picking an entry writes it back to Text and closes the popup. The button hands the
' current Text to Command as its parameter.
Imports System.Windows.Data
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

''' <summary>
''' A value shown in a text box (Text, bound two-way by default) with a button that runs Command to choose or change
''' it; DropDownIsOpen opens the list of the values already used in this session (a click on one sets Text).
''' </summary>
Public Class TextBoxEditSelector
    Inherits DockPanel

    ''' <summary>
    ''' Two-way by default, so a binding on Text receives the user's edits; OnTextChanged records
    ''' each new value in the list.
    ''' </summary>
    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Text), GetType(String), GetType(TextBoxEditSelector),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnTextChanged))
    Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register(NameOf(IsReadOnly), GetType(Boolean), GetType(TextBoxEditSelector))
    Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(Command), GetType(ICommand), GetType(TextBoxEditSelector))
    Public Shared ReadOnly DropDownIsOpenProperty As DependencyProperty = DependencyProperty.Register(NameOf(DropDownIsOpen), GetType(Boolean), GetType(TextBoxEditSelector),
        New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

    Private ReadOnly Usados As New ListBox
    ''' <summary>
    ''' StaysOpen False closes the popup on a click outside it, and the two-way binding on IsOpen
    ''' then sets DropDownIsOpen back to False.
    ''' </summary>
    Private ReadOnly Lista As New Popup With {.StaysOpen = False}

    Public Sub New()
        Dim box As New TextBox
        box.SetBinding(TextBox.TextProperty, New Binding(NameOf(Text)) With {.Source = Me, .Mode = BindingMode.TwoWay})
        box.SetBinding(TextBox.IsReadOnlyProperty, New Binding(NameOf(IsReadOnly)) With {.Source = Me})
        Dim boton As New Button With {.Content = "...", .Margin = New Thickness(3, 0, 0, 0), .Padding = New Thickness(5, 0, 5, 0)}
        boton.SetBinding(Button.CommandProperty, New Binding(NameOf(Command)) With {.Source = Me})
        boton.SetBinding(Button.CommandParameterProperty, New Binding(NameOf(Text)) With {.Source = Me})
        DockPanel.SetDock(boton, Dock.Right)
        Lista.Child = Usados
        Lista.PlacementTarget = box
        Lista.SetBinding(Popup.IsOpenProperty, New Binding(NameOf(DropDownIsOpen)) With {.Source = Me, .Mode = BindingMode.TwoWay})
        ' A picked item is copied to Text; it is already in the list, so OnTextChanged adds
        ' nothing. A change that leaves nothing selected only closes the popup.
        AddHandler Usados.SelectionChanged, Sub()
                                                If Usados.SelectedItem IsNot Nothing Then Text = Usados.SelectedItem
                                                DropDownIsOpen = False
                                            End Sub
        Children.Add(boton)
        Children.Add(box)
        Children.Add(Lista)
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

    Public Property Command As ICommand
        Get
            Return GetValue(CommandProperty)
        End Get
        Set(value As ICommand)
            SetValue(CommandProperty, value)
        End Set
    End Property

    Public Property DropDownIsOpen As Boolean
        Get
            Return GetValue(DropDownIsOpenProperty)
        End Get
        Set(value As Boolean)
            SetValue(DropDownIsOpenProperty, value)
        End Set
    End Property

    Private Shared Sub OnTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim s = DirectCast(d, TextBoxEditSelector)
        Dim t = TryCast(e.NewValue, String)
        ' Contains uses string equality, so typing "abc", then "abd", then "abc" leaves two
        ' entries; null and empty values are never listed. The TextBox pushes its text on losing
        ' focus, so one entry is added per committed value, not per keystroke.
        If Not String.IsNullOrEmpty(t) AndAlso Not s.Usados.Items.Contains(t) Then s.Usados.Items.Add(t)
    End Sub

End Class
