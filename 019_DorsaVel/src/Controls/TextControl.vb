' Edits text in a fixed-width box with an optional top row of Copy and Open buttons. Text and
' IsReadOnly are dependency properties that the inner TextBox binds to on this control itself.
' Changing LoadTextButtonMode calls ShowButtons, which shows each button and hides the whole row
' when none is asked for. Open writes the text to a new temporary .txt file and hands it to the
' shell.
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Controls

    ''' <summary>
    ''' Which buttons a <see cref="TextControl"/> shows: copy the text, open it in the text editor of the system, both.
    ''' </summary>
    Public Enum LoadTextButtonModes
        None
        Copy
        Open
        ''' <summary>
        ''' ShowButtons tests each value by equality: All shows both buttons and None hides the row.
        ''' </summary>
        All
    End Enum

    ''' <summary>
    ''' A text in a fixed-width box (Text, bound two-way by default; IsReadOnly), with the buttons LoadTextButtonMode asks for.
    ''' </summary>
    Public Class TextControl
        Inherits DockPanel

        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Text), GetType(String), GetType(TextControl),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register(NameOf(IsReadOnly), GetType(Boolean), GetType(TextControl))
        ''' <summary>
        ''' The callback calls ShowButtons whenever the mode changes; the constructor call covers
        ''' the default None.
        ''' </summary>
        Public Shared ReadOnly LoadTextButtonModeProperty As DependencyProperty = DependencyProperty.Register(NameOf(LoadTextButtonMode), GetType(LoadTextButtonModes), GetType(TextControl),
            New FrameworkPropertyMetadata(LoadTextButtonModes.None, Sub(d, e) DirectCast(d, TextControl).ShowButtons()))

        Private ReadOnly Botones As New StackPanel With {.Orientation = Orientation.Horizontal}
        Private ReadOnly Copiar As New Button With {.Content = "Copiar", .Margin = New Thickness(2)}
        Private ReadOnly Abrir As New Button With {.Content = "Abrir", .Margin = New Thickness(2)}

        Public Sub New()
            Dim box As New TextBox With {.FontFamily = New FontFamily("Consolas"), .AcceptsReturn = True, .AcceptsTab = True,
                                         .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}
            ' With Source set to Me and TwoWay mode, typing updates Text, and through its two-way
            ' default the outer binding too.
            box.SetBinding(TextBox.TextProperty, New Binding(NameOf(Text)) With {.Source = Me, .Mode = BindingMode.TwoWay})
            box.SetBinding(TextBox.IsReadOnlyProperty, New Binding(NameOf(IsReadOnly)) With {.Source = Me})
            ' Nothing is copied as an empty string, because Clipboard.SetText does not accept a
            ' null string.
            AddHandler Copiar.Click, Sub() Clipboard.SetText(If(Text, String.Empty))
            AddHandler Abrir.Click, Sub() OpenInEditor()
            Botones.Children.Add(Copiar)
            Botones.Children.Add(Abrir)
            ' The buttons dock at the top and the box, added last, fills the remaining space.
            DockPanel.SetDock(Botones, Dock.Top)
            Children.Add(Botones)
            Children.Add(box)
            ShowButtons()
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

        Public Property LoadTextButtonMode As LoadTextButtonModes
            Get
                Return GetValue(LoadTextButtonModeProperty)
            End Get
            Set(value As LoadTextButtonModes)
                SetValue(LoadTextButtonModeProperty, value)
            End Set
        End Property

        Private Sub ShowButtons()
            Dim m = LoadTextButtonMode
            ' For example, Copy shows Copiar, collapses Abrir and keeps the row visible.
            Copiar.Visibility = If(m = LoadTextButtonModes.Copy OrElse m = LoadTextButtonModes.All, Visibility.Visible, Visibility.Collapsed)
            Abrir.Visibility = If(m = LoadTextButtonModes.Open OrElse m = LoadTextButtonModes.All, Visibility.Visible, Visibility.Collapsed)
            Botones.Visibility = If(m = LoadTextButtonModes.None, Visibility.Collapsed, Visibility.Visible)
        End Sub

        ''' <summary>
        ''' Writes the text to a temporary file and opens it with the program the system has for .txt files.
        ''' </summary>
        Private Sub OpenInEditor()
            ' A random name in the temp folder keeps each Open in its own file; the .txt extension
            ' picks the program the system associates.
            Dim f = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName & ".txt")
            IO.File.WriteAllText(f, If(Text, String.Empty))
            ' UseShellExecute must be True to open a document rather than start an executable.
            Process.Start(New ProcessStartInfo(f) With {.UseShellExecute = True})
        End Sub

    End Class

End Namespace
