' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace DevExpress.Xpf.Bars
    Public Interface IBarItem
    End Interface

    Public Interface IBarItemLinkControl
    End Interface

    ''' <summary>Items of a bar container; AddRange as the callers fill popups.</summary>
    Public Class BarItemCollection
        Inherits ObservableCollection(Of Object)
        Public Sub AddRange(items As IEnumerable)
            If items Is Nothing Then Return
            For Each entry In items
                Add(entry)
            Next
        End Sub
    End Class

    Public Class BarItem
        Inherits ContentControl
        Implements IBarItem
        Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register("Command", GetType(ICommand), GetType(BarItem))
        Public Property Command As ICommand
            Get
                Return GetValue(CommandProperty)
            End Get
            Set(value As ICommand)
                SetValue(CommandProperty, value)
            End Set
        End Property
        Public Shared ReadOnly CommandParameterProperty As DependencyProperty = DependencyProperty.Register("CommandParameter", GetType(Object), GetType(BarItem))
        Public Property CommandParameter As Object
            Get
                Return GetValue(CommandParameterProperty)
            End Get
            Set(value As Object)
                SetValue(CommandParameterProperty, value)
            End Set
        End Property
        Public Shared ReadOnly GlyphProperty As DependencyProperty = DependencyProperty.Register("Glyph", GetType(ImageSource), GetType(BarItem))
        Public Property Glyph As ImageSource
            Get
                Return GetValue(GlyphProperty)
            End Get
            Set(value As ImageSource)
                SetValue(GlyphProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SmallGlyphProperty As DependencyProperty = DependencyProperty.Register("SmallGlyph", GetType(ImageSource), GetType(BarItem))
        Public Property SmallGlyph As ImageSource
            Get
                Return GetValue(SmallGlyphProperty)
            End Get
            Set(value As ImageSource)
                SetValue(SmallGlyphProperty, value)
            End Set
        End Property
        Public Shared ReadOnly LargeGlyphProperty As DependencyProperty = DependencyProperty.Register("LargeGlyph", GetType(ImageSource), GetType(BarItem))
        Public Property LargeGlyph As ImageSource
            Get
                Return GetValue(LargeGlyphProperty)
            End Get
            Set(value As ImageSource)
                SetValue(LargeGlyphProperty, value)
            End Set
        End Property
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarCheckItem
        Inherits BarItem
        Public Shared ReadOnly IsCheckedProperty As DependencyProperty = DependencyProperty.Register("IsChecked", GetType(Nullable(Of Boolean)), GetType(BarCheckItem))
        Public Property IsChecked As Nullable(Of Boolean)
            Get
                Return GetValue(IsCheckedProperty)
            End Get
            Set(value As Nullable(Of Boolean))
                SetValue(IsCheckedProperty, value)
            End Set
        End Property
    End Class

    Public Class BarSplitCheckItem
        Inherits BarCheckItem
    End Class

    <ContentProperty("Items")>
    Public Class BarSubItem
        Inherits BarItem
        Public ReadOnly Property Items As BarItemCollection = New BarItemCollection
    End Class

    Public Class BarLinkContainerItem
        Inherits BarItem
        Public ReadOnly Property ItemLinks As BarItemCollection = New BarItemCollection
        Public Shared ReadOnly ItemLinksSourceProperty As DependencyProperty = DependencyProperty.Register("ItemLinksSource", GetType(IEnumerable), GetType(BarLinkContainerItem), New PropertyMetadata(Nothing, AddressOf OnItemLinksSourceChanged))
        Public Property ItemLinksSource As IEnumerable
            Get
                Return GetValue(ItemLinksSourceProperty)
            End Get
            Set(value As IEnumerable)
                SetValue(ItemLinksSourceProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' This stub copies the new source's entries into ItemLinks once for each assignment, and
        ''' assigning Nothing leaves ItemLinks empty. Later changes inside the same source
        ''' collection are not followed, as they are in DevExpress, which keeps the links in step
        ''' with the bound collection.
        ''' </summary>
        Private Shared Sub OnItemLinksSourceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim item = DirectCast(d, BarLinkContainerItem)
            item.ItemLinks.Clear()
            item.ItemLinks.AddRange(TryCast(e.NewValue, IEnumerable))
        End Sub
    End Class

    Public Class BarContainerItem
        Inherits BarItem
    End Class

    Public Class BarItemSeparator
        Inherits BarItem
    End Class

    Public Class BarControlContainerItem
        Inherits BarItem
        Public Shared ReadOnly ItemLinksAlignmentProperty As DependencyProperty = DependencyProperty.Register("ItemLinksAlignment", GetType(HorizontalAlignment), GetType(BarControlContainerItem))
        Public Property ItemLinksAlignment As HorizontalAlignment
            Get
                Return GetValue(ItemLinksAlignmentProperty)
            End Get
            Set(value As HorizontalAlignment)
                SetValue(ItemLinksAlignmentProperty, value)
            End Set
        End Property
    End Class

    Public Class BarItemLink
        Inherits DependencyObject
        Public Property Item As BarItem
    End Class

    Public Class BarSubItemLink
        Inherits BarItemLink
    End Class

    Public Class BarItemLinkControl
        Inherits Control
        Implements IBarItemLinkControl
    End Class

    Public Class BarSubItemLinkControl
        Inherits BarItemLinkControl
    End Class

    ''' <summary>How a link control reacts to the mouse; overridden by the callers' buttons.</summary>
    Public Class BarSubItemLinkControlStrategy
        Public Sub New(instance As IBarItemLinkControl)
            LinksControl = instance
        End Sub
        Public Property Item As BarItem
        Public Property Link As BarItemLink
        Public Property LinksControl As Object
        Public Property IsPopupOpen As Boolean
        ''' <summary>
        ''' This only raises the flag, and no popup appears, unlike DevExpress, where ShowPopup
        ''' opens the sub-item's popup.
        ''' </summary>
        Public Overridable Sub ShowPopup()
            IsPopupOpen = True
        End Sub
        Public Overridable Function OnMouseEnter(args As MouseEventArgs) As Boolean
            Return False
        End Function
        Public Overridable Function OnMouseLeftButtonUp(args As MouseButtonEventArgs) As Boolean
            Return False
        End Function
        Public Overridable Function OnPreviewMouseLeftButtonDown(args As MouseButtonEventArgs) As Boolean
            Return False
        End Function
        Public Overridable Function OnPreviewMouseRightButtonDown(args As MouseButtonEventArgs) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>Registry of factories by type, as the callers register their links and strategies.</summary>
    Public Class BarItemFactoryRegistry
        Private ReadOnly factories As New Dictionary(Of Type, Func(Of Object, Object))
        Public Sub RegisterObject(ownerType As Type, createdType As Type, create As Func(Of Object, Object))
            factories(ownerType) = create
        End Sub
        Public Function Create(ownerType As Type, arg As Object) As Object
            Dim factory As Func(Of Object, Object) = Nothing
            Return If(factories.TryGetValue(ownerType, factory), factory(arg), Nothing)
        End Function
    End Class

    Public Class BarItemLinkCreator
        Public Shared ReadOnly Property [Default] As BarItemFactoryRegistry = New BarItemFactoryRegistry
    End Class

    Public Class BarItemLinkControlCreator
        Public Shared ReadOnly Property [Default] As BarItemFactoryRegistry = New BarItemFactoryRegistry
    End Class

    Public Class BarItemLinkControlStrategyCreator
        Public Shared ReadOnly Property [Default] As BarItemFactoryRegistry = New BarItemFactoryRegistry
    End Class

    <ContentProperty("Items")>
    Public Class PopupMenu
        Inherits Control
        Public ReadOnly Property Items As BarItemCollection = New BarItemCollection
        Public Property Placement As System.Windows.Controls.Primitives.PlacementMode
        ''' <summary>
        ''' IsOpen here is a plain property that opens nothing. DevExpress's PopupMenu is a popup
        ''' that shows itself when IsOpen is set to True.
        ''' </summary>
        Public Property IsOpen As Boolean
    End Class

    Public Class GalleryControl
        Inherits Control
    End Class

    Public Class BarManager
        Inherits ContentControl
        Public ReadOnly Property Items As BarItemCollection = New BarItemCollection
        ''' <summary>
        ''' This attached value is only stored in this stub, so a right click shows no menu.
        ''' DevExpress opens the attached popup menu as the element's context menu.
        ''' </summary>
        Public Shared ReadOnly DXContextMenuProperty As DependencyProperty = DependencyProperty.RegisterAttached("DXContextMenu", GetType(Object), GetType(BarManager))
        Public Shared Function GetDXContextMenu(element As DependencyObject) As Object
            Return element.GetValue(DXContextMenuProperty)
        End Function
        Public Shared Sub SetDXContextMenu(element As DependencyObject, value As Object)
            element.SetValue(DXContextMenuProperty, value)
        End Sub
        Public Shared ReadOnly DXContextMenuPlacementProperty As DependencyProperty = DependencyProperty.RegisterAttached("DXContextMenuPlacement", GetType(System.Windows.Controls.Primitives.PlacementMode), GetType(BarManager))
        Public Shared Function GetDXContextMenuPlacement(element As DependencyObject) As System.Windows.Controls.Primitives.PlacementMode
            Return element.GetValue(DXContextMenuPlacementProperty)
        End Function
        Public Shared Sub SetDXContextMenuPlacement(element As DependencyObject, value As System.Windows.Controls.Primitives.PlacementMode)
            element.SetValue(DXContextMenuPlacementProperty, value)
        End Sub
    End Class

    Public Class BarItemAttachedProperties
        Public Shared ReadOnly RibbonItemsPopupMenuProperty As DependencyProperty = DependencyProperty.RegisterAttached("RibbonItemsPopupMenu", GetType(PopupMenu), GetType(BarItemAttachedProperties))
        Public Shared Function GetRibbonItemsPopupMenu(element As DependencyObject) As PopupMenu
            Return element.GetValue(RibbonItemsPopupMenuProperty)
        End Function
        Public Shared Sub SetRibbonItemsPopupMenu(element As DependencyObject, value As PopupMenu)
            element.SetValue(RibbonItemsPopupMenuProperty, value)
        End Sub
    End Class

End Namespace

