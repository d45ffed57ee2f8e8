Imports System.Windows.Media

''' <summary>
''' A small button showing an icon of the Segoe MDL2 Assets font, named by Icon ("reset24x24outline": the icon
''' "reset"; a name it doesn't know is shown as text), that runs Command.
''' </summary>
Public Class FontIconButtonControl
    Inherits Button

    Public Shared ReadOnly IconProperty As DependencyProperty = DependencyProperty.Register(NameOf(Icon), GetType(String), GetType(FontIconButtonControl),
        New FrameworkPropertyMetadata(Nothing, AddressOf OnIconChanged))

    Private Shared ReadOnly Glyphs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"reset", ChrW(&HE72C)}, {"refresh", ChrW(&HE72C)}, {"add", ChrW(&HE710)}, {"delete", ChrW(&HE74D)},
        {"edit", ChrW(&HE70F)}, {"search", ChrW(&HE721)}, {"save", ChrW(&HE74E)}, {"folder", ChrW(&HE8B7)}}

    Public Sub New()
        Padding = New Thickness(3)
        Margin = New Thickness(2, 0, 0, 0)
    End Sub

    Public Property Icon As String
        Get
            Return GetValue(IconProperty)
        End Get
        Set(value As String)
            SetValue(IconProperty, value)
        End Set
    End Property

    Private Shared Sub OnIconChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim b = DirectCast(d, FontIconButtonControl)
        Dim name = If(TryCast(e.NewValue, String), String.Empty)
        Dim m = System.Text.RegularExpressions.Regex.Match(name, "^[A-Za-z]+")
        Dim glyph As String = Nothing
        If m.Success AndAlso Glyphs.TryGetValue(m.Value, glyph) Then
            b.Content = New TextBlock With {.Text = glyph, .FontFamily = New FontFamily("Segoe MDL2 Assets")}
        Else
            b.Content = name
        End If
    End Sub

End Class
