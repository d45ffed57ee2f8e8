' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace DevExpress.Xpf.Core
    Public Class ThemedWindow
        Inherits Window
        Public ReadOnly Property HeaderItems As New ObservableCollection(Of Object)
    End Class

    ''' <summary>A named theme, registered by the callers under their own names.</summary>
    Public Class Theme
        Private Shared ReadOnly registered As New Dictionary(Of String, Theme)(StringComparer.OrdinalIgnoreCase)
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
        Public Shared ReadOnly Property Office2019White As New Theme("Office2019White")
        Public Shared ReadOnly Property Office2019Black As New Theme("Office2019Black")
        ''' <summary>
        ''' Only the two names are joined, so RedWine on Office2019Black gives a theme named
        ''' RedWineOffice2019Black that carries none of the palette's colors, whereas a theme
        ''' created by DevExpress applies the palette.
        ''' </summary>
        Public Shared Function CreateTheme(palette As ThemePalette, baseTheme As Theme) As Theme
            Return New Theme(palette.Name & baseTheme.Name)
        End Function
        ''' <summary>
        ''' Registration here only fills a private dictionary that nothing reads, so a registered
        ''' name cannot be looked up or applied, whereas in DevExpress Theme.FindTheme returns
        ''' registered themes.
        ''' </summary>
        Public Shared Sub RegisterTheme(theme As Theme)
            registered(theme.Name) = theme
        End Sub
    End Class

    Public Class ThemePalette
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
        Public ReadOnly Property Colors As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
        Public Sub SetColor(name As String, value As Color)
            Colors(name) = value
        End Sub
    End Class

    Public Class PredefinedThemePalettes
        Public Shared ReadOnly Property RedWine As New ThemePalette("RedWine")
        Public Shared ReadOnly Property Brickwork As New ThemePalette("Brickwork")
    End Class

    Public Class SimpleButton
        Inherits Button
        Public Shared ReadOnly GlyphProperty As DependencyProperty = DependencyProperty.Register("Glyph", GetType(ImageSource), GetType(SimpleButton))
        Public Property Glyph As ImageSource
            Get
                Return GetValue(GlyphProperty)
            End Get
            Set(value As ImageSource)
                SetValue(GlyphProperty, value)
            End Set
        End Property
    End Class

    Public Class CancelRoutedEventArgs
        Inherits RoutedEventArgs
        Public Property Cancel As Boolean
    End Class

    Public Class TabControlTabRemovedEventArgs
        Inherits RoutedEventArgs
        Public Property Item As Object
    End Class

    Public Class TabControlTabRemovingEventArgs
        Inherits CancelRoutedEventArgs
        Public Property Item As Object
    End Class

    Public Class TabControlSelectionChangedEventArgs
        Inherits RoutedEventArgs
        Public Property NewSelectedItem As Object
    End Class

End Namespace

Namespace DevExpress.Xpf.Core.Native
    ''' <summary>Visual/logical tree look-ups.</summary>
    Public Module LayoutHelper
        Public Function FindParentObject(Of T As Class)(child As DependencyObject) As T
            Dim current = child
            While current IsNot Nothing
                If TypeOf current Is T Then Return DirectCast(CObj(current), T)
                Dim parent = If(TypeOf current Is Visual OrElse TypeOf current Is System.Windows.Media.Media3D.Visual3D, VisualTreeHelper.GetParent(current), Nothing)
                current = If(parent, LogicalTreeHelper.GetParent(current))
            End While
            Return Nothing
        End Function
        Public Function FindElementByName(root As DependencyObject, name As String) As FrameworkElement
            If root Is Nothing Then Return Nothing
            Dim fe = TryCast(root, FrameworkElement)
            If fe IsNot Nothing AndAlso fe.Name = name Then Return fe
            For i = 0 To VisualTreeHelper.GetChildrenCount(root) - 1
                Dim found = FindElementByName(VisualTreeHelper.GetChild(root, i), name)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Module

End Namespace

