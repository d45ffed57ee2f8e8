' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports DevExpress.Xpf.Bars

Namespace DevExpress.Xpf.Ribbon
    Public Enum RibbonTitleBarVisibility
        Auto
        Visible
        Collapsed
    End Enum
    Public Enum RibbonToolbarShowMode
        [Default]
        ShowInRibbon
    End Enum
    Public Enum RibbonPageCategoryAlignment
        [Default]
        Near
    End Enum
    Public Enum GlyphSize
        [Default]
        Medium
        Large
    End Enum
    <ContentProperty("Items")>
    Public Class RibbonControl
        Inherits Control
        Public ReadOnly Property Items As New ObservableCollection(Of Object)
        Public Shared ReadOnly ApplicationMenuProperty As DependencyProperty = DependencyProperty.Register("ApplicationMenu", GetType(Object), GetType(RibbonControl))
        Public Property ApplicationMenu As Object
            Get
                Return GetValue(ApplicationMenuProperty)
            End Get
            Set(value As Object)
                SetValue(ApplicationMenuProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ApplicationMenuButtonGlyphProperty As DependencyProperty = DependencyProperty.Register("ApplicationMenuButtonGlyph", GetType(ImageSource), GetType(RibbonControl))
        Public Property ApplicationMenuButtonGlyph As ImageSource
            Get
                Return GetValue(ApplicationMenuButtonGlyphProperty)
            End Get
            Set(value As ImageSource)
                SetValue(ApplicationMenuButtonGlyphProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ApplicationMenuButtonTextProperty As DependencyProperty = DependencyProperty.Register("ApplicationMenuButtonText", GetType(String), GetType(RibbonControl))
        Public Property ApplicationMenuButtonText As String
            Get
                Return GetValue(ApplicationMenuButtonTextProperty)
            End Get
            Set(value As String)
                SetValue(ApplicationMenuButtonTextProperty, value)
            End Set
        End Property
        Public Shared ReadOnly RibbonTitleBarVisibilityProperty As DependencyProperty = DependencyProperty.Register("RibbonTitleBarVisibility", GetType(RibbonTitleBarVisibility), GetType(RibbonControl))
        Public Property RibbonTitleBarVisibility As RibbonTitleBarVisibility
            Get
                Return GetValue(RibbonTitleBarVisibilityProperty)
            End Get
            Set(value As RibbonTitleBarVisibility)
                SetValue(RibbonTitleBarVisibilityProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SelectedPageProperty As DependencyProperty = DependencyProperty.Register("SelectedPage", GetType(RibbonPage), GetType(RibbonControl))
        Public Property SelectedPage As RibbonPage
            Get
                Return GetValue(SelectedPageProperty)
            End Get
            Set(value As RibbonPage)
                SetValue(SelectedPageProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SelectedPageIndexProperty As DependencyProperty = DependencyProperty.Register("SelectedPageIndex", GetType(Integer), GetType(RibbonControl))
        Public Property SelectedPageIndex As Integer
            Get
                Return GetValue(SelectedPageIndexProperty)
            End Get
            Set(value As Integer)
                SetValue(SelectedPageIndexProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ToolbarShowModeProperty As DependencyProperty = DependencyProperty.Register("ToolbarShowMode", GetType(RibbonToolbarShowMode), GetType(RibbonControl))
        Public Property ToolbarShowMode As RibbonToolbarShowMode
            Get
                Return GetValue(ToolbarShowModeProperty)
            End Get
            Set(value As RibbonToolbarShowMode)
                SetValue(ToolbarShowModeProperty, value)
            End Set
        End Property
        Public Shared ReadOnly PageCategoryAlignmentProperty As DependencyProperty = DependencyProperty.RegisterAttached("PageCategoryAlignment", GetType(RibbonPageCategoryAlignment), GetType(RibbonControl))
        Public Shared Function GetPageCategoryAlignment(element As DependencyObject) As RibbonPageCategoryAlignment
            Return element.GetValue(PageCategoryAlignmentProperty)
        End Function
        Public Shared Sub SetPageCategoryAlignment(element As DependencyObject, value As RibbonPageCategoryAlignment)
            element.SetValue(PageCategoryAlignmentProperty, value)
        End Sub
    End Class

    <ContentProperty("Pages")>
    Public Class RibbonPageCategoryBase
        Inherits FrameworkContentElement
        Public ReadOnly Property Pages As New ObservableCollection(Of RibbonPage)
        Public Shared ReadOnly CaptionProperty As DependencyProperty = DependencyProperty.Register("Caption", GetType(Object), GetType(RibbonPageCategoryBase))
        Public Property Caption As Object
            Get
                Return GetValue(CaptionProperty)
            End Get
            Set(value As Object)
                SetValue(CaptionProperty, value)
            End Set
        End Property
    End Class

    Public Class RibbonDefaultPageCategory
        Inherits RibbonPageCategoryBase
    End Class

    <ContentProperty("Groups")>
    Public Class RibbonPage
        Inherits FrameworkContentElement
        Public ReadOnly Property Groups As New ObservableCollection(Of Object)
        Public Shared ReadOnly CaptionProperty As DependencyProperty = DependencyProperty.Register("Caption", GetType(Object), GetType(RibbonPage))
        Public Property Caption As Object
            Get
                Return GetValue(CaptionProperty)
            End Get
            Set(value As Object)
                SetValue(CaptionProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' The property is registered without metadata, so IsVisible starts out False in this stub,
        ''' while a DevExpress RibbonPage is visible by default.
        ''' </summary>
        Public Shared ReadOnly IsVisibleProperty As DependencyProperty = DependencyProperty.Register("IsVisible", GetType(Boolean), GetType(RibbonPage))
        Public Property IsVisible As Boolean
            Get
                Return GetValue(IsVisibleProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsVisibleProperty, value)
            End Set
        End Property
        Public Shared ReadOnly KeyTipProperty As DependencyProperty = DependencyProperty.Register("KeyTip", GetType(String), GetType(RibbonPage))
        Public Property KeyTip As String
            Get
                Return GetValue(KeyTipProperty)
            End Get
            Set(value As String)
                SetValue(KeyTipProperty, value)
            End Set
        End Property
        Public Shared ReadOnly VisibilityProperty As DependencyProperty = DependencyProperty.Register("Visibility", GetType(Visibility), GetType(RibbonPage))
        Public Property Visibility As Visibility
            Get
                Return GetValue(VisibilityProperty)
            End Get
            Set(value As Visibility)
                SetValue(VisibilityProperty, value)
            End Set
        End Property
    End Class

    <ContentProperty("Items")>
    Public Class RibbonPageGroup
        Inherits Control
        Public ReadOnly Property Items As BarItemCollection = New BarItemCollection
        Public Shared ReadOnly CaptionProperty As DependencyProperty = DependencyProperty.Register("Caption", GetType(Object), GetType(RibbonPageGroup))
        Public Property Caption As Object
            Get
                Return GetValue(CaptionProperty)
            End Get
            Set(value As Object)
                SetValue(CaptionProperty, value)
            End Set
        End Property
        Public Shared ReadOnly GlyphSizeProperty As DependencyProperty = DependencyProperty.Register("GlyphSize", GetType(GlyphSize), GetType(RibbonPageGroup))
        Public Property GlyphSize As GlyphSize
            Get
                Return GetValue(GlyphSizeProperty)
            End Get
            Set(value As GlyphSize)
                SetValue(GlyphSizeProperty, value)
            End Set
        End Property
        Public Shared ReadOnly KeyTipProperty As DependencyProperty = DependencyProperty.Register("KeyTip", GetType(String), GetType(RibbonPageGroup))
        Public Property KeyTip As String
            Get
                Return GetValue(KeyTipProperty)
            End Get
            Set(value As String)
                SetValue(KeyTipProperty, value)
            End Set
        End Property
    End Class

    Public Class RibbonGroupSeparator
        Inherits Control
    End Class

    <ContentProperty("Items")>
    Public Class BackstageViewControl
        Inherits Control
        Public ReadOnly Property Items As New ObservableCollection(Of Object)
    End Class

    <ContentProperty("ControlPane")>
    Public Class BackstageTabItem
        Inherits Control
        Public Shared ReadOnly ContentProperty As DependencyProperty = DependencyProperty.Register("Content", GetType(Object), GetType(BackstageTabItem))
        Public Property Content As Object
            Get
                Return GetValue(ContentProperty)
            End Get
            Set(value As Object)
                SetValue(ContentProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ControlPaneProperty As DependencyProperty = DependencyProperty.Register("ControlPane", GetType(Object), GetType(BackstageTabItem))
        Public Property ControlPane As Object
            Get
                Return GetValue(ControlPaneProperty)
            End Get
            Set(value As Object)
                SetValue(ControlPaneProperty, value)
            End Set
        End Property
    End Class

    Public Class GalleryItem
        Inherits FrameworkContentElement
        Public Shared ReadOnly CaptionProperty As DependencyProperty = DependencyProperty.Register("Caption", GetType(Object), GetType(GalleryItem))
        Public Property Caption As Object
            Get
                Return GetValue(CaptionProperty)
            End Get
            Set(value As Object)
                SetValue(CaptionProperty, value)
            End Set
        End Property
        Public Shared ReadOnly KeyProperty As DependencyProperty = DependencyProperty.Register("Key", GetType(Object), GetType(GalleryItem))
        Public Property Key As Object
            Get
                Return GetValue(KeyProperty)
            End Get
            Set(value As Object)
                SetValue(KeyProperty, value)
            End Set
        End Property
    End Class

End Namespace

