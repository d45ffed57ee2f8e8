' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.ComponentModel
Imports DevExpress.Xpf.Docking.Base

Namespace DevExpress.Xpf.Docking
    Public Enum DockOperation
        Dock
        Float
        Move
        Reorder
        Close
    End Enum
    Public Class BaseLayoutItem
        Inherits Control
        Public Shared ReadOnly CaptionProperty As DependencyProperty = DependencyProperty.Register("Caption", GetType(Object), GetType(BaseLayoutItem))
        Public Property Caption As Object
            Get
                Return GetValue(CaptionProperty)
            End Get
            Set(value As Object)
                SetValue(CaptionProperty, value)
            End Set
        End Property
        Public Shared ReadOnly FloatSizeProperty As DependencyProperty = DependencyProperty.Register("FloatSize", GetType(Size), GetType(BaseLayoutItem))
        Public Property FloatSize As Size
            Get
                Return GetValue(FloatSizeProperty)
            End Get
            Set(value As Size)
                SetValue(FloatSizeProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ItemWidthProperty As DependencyProperty = DependencyProperty.Register("ItemWidth", GetType(GridLength), GetType(BaseLayoutItem))
        Public Property ItemWidth As GridLength
            Get
                Return GetValue(ItemWidthProperty)
            End Get
            Set(value As GridLength)
                SetValue(ItemWidthProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ItemHeightProperty As DependencyProperty = DependencyProperty.Register("ItemHeight", GetType(GridLength), GetType(BaseLayoutItem))
        Public Property ItemHeight As GridLength
            Get
                Return GetValue(ItemHeightProperty)
            End Get
            Set(value As GridLength)
                SetValue(ItemHeightProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' None of these properties is registered with metadata, so AllowClose, AllowDrag,
        ''' AllowFloat and AllowSizing start as False here, while DevExpress defaults them to True.
        ''' </summary>
        Public Shared ReadOnly AllowCloseProperty As DependencyProperty = DependencyProperty.Register("AllowClose", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property AllowClose As Boolean
            Get
                Return GetValue(AllowCloseProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowCloseProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AllowDragProperty As DependencyProperty = DependencyProperty.Register("AllowDrag", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property AllowDrag As Boolean
            Get
                Return GetValue(AllowDragProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowDragProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AllowFloatProperty As DependencyProperty = DependencyProperty.Register("AllowFloat", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property AllowFloat As Boolean
            Get
                Return GetValue(AllowFloatProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowFloatProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AllowSizingProperty As DependencyProperty = DependencyProperty.Register("AllowSizing", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property AllowSizing As Boolean
            Get
                Return GetValue(AllowSizingProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowSizingProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ShowCloseButtonProperty As DependencyProperty = DependencyProperty.Register("ShowCloseButton", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property ShowCloseButton As Boolean
            Get
                Return GetValue(ShowCloseButtonProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowCloseButtonProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ShowExpandButtonProperty As DependencyProperty = DependencyProperty.Register("ShowExpandButton", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property ShowExpandButton As Boolean
            Get
                Return GetValue(ShowExpandButtonProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowExpandButtonProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ShowHeaderProperty As DependencyProperty = DependencyProperty.Register("ShowHeader", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property ShowHeader As Boolean
            Get
                Return GetValue(ShowHeaderProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowHeaderProperty, value)
            End Set
        End Property
        Public Shared ReadOnly IsActiveProperty As DependencyProperty = DependencyProperty.Register("IsActive", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property IsActive As Boolean
            Get
                Return GetValue(IsActiveProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsActiveProperty, value)
            End Set
        End Property
        Public Shared ReadOnly IsFloatingProperty As DependencyProperty = DependencyProperty.Register("IsFloating", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property IsFloating As Boolean
            Get
                Return GetValue(IsFloatingProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsFloatingProperty, value)
            End Set
        End Property
        Public Shared ReadOnly IsSelectedItemProperty As DependencyProperty = DependencyProperty.Register("IsSelectedItem", GetType(Boolean), GetType(BaseLayoutItem))
        Public Property IsSelectedItem As Boolean
            Get
                Return GetValue(IsSelectedItemProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsSelectedItemProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Nothing in this stub assigns Manager, so it stays Nothing unless a caller sets it, and
        ''' GetDockLayoutManager then falls back to walking the tree; in DevExpress the owning
        ''' DockLayoutManager fills it.
        ''' </summary>
        Public Property Manager As DockLayoutManager
        Protected Overridable Sub OnClosing(e As CancelEventArgs)
        End Sub
    End Class

    <ContentProperty("Content")>
    Public Class LayoutPanel
        Inherits BaseLayoutItem
        Public Shared ReadOnly ContentProperty As DependencyProperty = DependencyProperty.Register("Content", GetType(Object), GetType(LayoutPanel))
        Public Property Content As Object
            Get
                Return GetValue(ContentProperty)
            End Get
            Set(value As Object)
                SetValue(ContentProperty, value)
            End Set
        End Property
    End Class

    Public Class DocumentPanel
        Inherits LayoutPanel
    End Class

    <ContentProperty("Items")>
    Public Class LayoutGroup
        Inherits BaseLayoutItem
        Public ReadOnly Property Items As ObservableCollection(Of BaseLayoutItem) = New ObservableCollection(Of BaseLayoutItem)
        Public Shared ReadOnly OrientationProperty As DependencyProperty = DependencyProperty.Register("Orientation", GetType(Orientation), GetType(LayoutGroup))
        Public Property Orientation As Orientation
            Get
                Return GetValue(OrientationProperty)
            End Get
            Set(value As Orientation)
                SetValue(OrientationProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(BaseLayoutItem), GetType(LayoutGroup))
        Public Property SelectedItem As BaseLayoutItem
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As BaseLayoutItem)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' This plain property starts as False and nothing here reads it, while in DevExpress it
        ''' defaults to True and a group whose children are all removed is destroyed.
        ''' </summary>
        Public Property DestroyOnClosingChildren As Boolean
        Public Shared ReadOnly SelectedItemChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedItemChanged", RoutingStrategy.Bubble, GetType(SelectedItemChangedEventHandler), GetType(LayoutGroup))
        ''' <summary>
        ''' Nothing raises this event when SelectedItem changes, unlike DevExpress, where selecting
        ''' another child raises it.
        ''' </summary>
        Public Custom Event SelectedItemChanged As SelectedItemChangedEventHandler
            AddHandler(value As SelectedItemChangedEventHandler)
                [AddHandler](SelectedItemChangedEvent, value)
            End AddHandler
            RemoveHandler(value As SelectedItemChangedEventHandler)
                [RemoveHandler](SelectedItemChangedEvent, value)
            End RemoveHandler
            RaiseEvent(sender As Object, e As RoutedEventArgs)
                [RaiseEvent](e)
            End RaiseEvent
        End Event
        Public Sub Add(item As BaseLayoutItem)
            Items.Add(item)
        End Sub
        Public Function Remove(item As BaseLayoutItem) As Boolean
            Return Items.Remove(item)
        End Function
    End Class

    Public Class SelectedItemChangedEventArgs
        Inherits RoutedEventArgs
        Public Property Item As BaseLayoutItem
    End Class

    Public Delegate Sub SelectedItemChangedEventHandler(sender As Object, e As SelectedItemChangedEventArgs)
    Public Class DocumentGroup
        Inherits LayoutGroup
    End Class

    Public Class TabbedGroup
        Inherits LayoutGroup
    End Class

    Public Class FloatGroup
        Inherits LayoutGroup
        Public Shared ReadOnly FloatLocationProperty As DependencyProperty = DependencyProperty.Register("FloatLocation", GetType(Point), GetType(FloatGroup))
        Public Property FloatLocation As Point
            Get
                Return GetValue(FloatLocationProperty)
            End Get
            Set(value As Point)
                SetValue(FloatLocationProperty, value)
            End Set
        End Property
    End Class

    Public Interface IActiveItemOwner
        Sub Activate(item As BaseLayoutItem)
    End Interface

    ''' <summary>Moves items between the groups of a layout.</summary>
    Public Class DockController
        Implements IActiveItemOwner
        Public Sub New(manager As DockLayoutManager)
            Me.Manager = manager
        End Sub
        Public Property Manager As DockLayoutManager
        ''' <summary>
        ''' This only sets ActiveDockItem, so IsActive keeps its value and DockItemActivated is not
        ''' raised, whereas DevExpress raises DockItemActivated when an item is activated.
        ''' </summary>
        Public Sub Activate(item As BaseLayoutItem) Implements IActiveItemOwner.Activate
            Manager.ActiveDockItem = item
        End Sub
        Public Function Insert(group As LayoutGroup, item As BaseLayoutItem, index As Integer) As Boolean
            DetachFromParent(item)
            group.Items.Insert(Math.Min(Math.Max(index, 0), group.Items.Count), item)
            Return True
        End Function
        Public Function Float(item As BaseLayoutItem) As FloatGroup
            DetachFromParent(item)
            Dim group As New FloatGroup
            group.Items.Add(item)
            item.IsFloating = True
            Manager.FloatGroups.Add(group)
            Return group
        End Function
        ''' <summary>
        ''' This removes the item from every group and always returns True, ignoring AllowClose and
        ''' never calling OnClosing, while in DevExpress closing can be cancelled and a closed panel
        ''' moves to the manager's closed panels.
        ''' </summary>
        Public Function Close(item As BaseLayoutItem) As Boolean
            DetachFromParent(item)
            Return True
        End Function
        Private Sub DetachFromParent(item As BaseLayoutItem)
            For Each group In Manager.AllGroups()
                group.Items.Remove(item)
            Next
        End Sub
    End Class

    Public Class DockLayoutManager
        Inherits Control
        Public Sub New()
            DockController = New DockController(Me)
        End Sub
        Public Shared ReadOnly LayoutRootProperty As DependencyProperty = DependencyProperty.Register("LayoutRoot", GetType(LayoutGroup), GetType(DockLayoutManager))
        Public Property LayoutRoot As LayoutGroup
            Get
                Return GetValue(LayoutRootProperty)
            End Get
            Set(value As LayoutGroup)
                SetValue(LayoutRootProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ActiveDockItemProperty As DependencyProperty = DependencyProperty.Register("ActiveDockItem", GetType(BaseLayoutItem), GetType(DockLayoutManager))
        Public Property ActiveDockItem As BaseLayoutItem
            Get
                Return GetValue(ActiveDockItemProperty)
            End Get
            Set(value As BaseLayoutItem)
                SetValue(ActiveDockItemProperty, value)
            End Set
        End Property
        Public ReadOnly Property DockController As DockController
        Public ReadOnly Property FloatGroups As ObservableCollection(Of FloatGroup) = New ObservableCollection(Of FloatGroup)
        ''' <summary>
        ''' No code in this stub raises DockOperationStarting, DockOperationCompleted or
        ''' DockItemActivated, so attached handlers never run, whereas in DevExpress a starting
        ''' handler can cancel the operation through Cancel.
        ''' </summary>
        Public Shared ReadOnly DockOperationStartingEvent As RoutedEvent = EventManager.RegisterRoutedEvent("DockOperationStarting", RoutingStrategy.Bubble, GetType(DockOperationStartingEventHandler), GetType(DockLayoutManager))
        Public Custom Event DockOperationStarting As DockOperationStartingEventHandler
            AddHandler(value As DockOperationStartingEventHandler)
                [AddHandler](DockOperationStartingEvent, value)
            End AddHandler
            RemoveHandler(value As DockOperationStartingEventHandler)
                [RemoveHandler](DockOperationStartingEvent, value)
            End RemoveHandler
            RaiseEvent(sender As Object, e As RoutedEventArgs)
                [RaiseEvent](e)
            End RaiseEvent
        End Event
        Public Shared ReadOnly DockOperationCompletedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("DockOperationCompleted", RoutingStrategy.Bubble, GetType(DockOperationCompletedEventHandler), GetType(DockLayoutManager))
        Public Custom Event DockOperationCompleted As DockOperationCompletedEventHandler
            AddHandler(value As DockOperationCompletedEventHandler)
                [AddHandler](DockOperationCompletedEvent, value)
            End AddHandler
            RemoveHandler(value As DockOperationCompletedEventHandler)
                [RemoveHandler](DockOperationCompletedEvent, value)
            End RemoveHandler
            RaiseEvent(sender As Object, e As RoutedEventArgs)
                [RaiseEvent](e)
            End RaiseEvent
        End Event
        Public Shared ReadOnly DockItemActivatedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("DockItemActivated", RoutingStrategy.Bubble, GetType(DockItemActivatedEventHandler), GetType(DockLayoutManager))
        Public Custom Event DockItemActivated As DockItemActivatedEventHandler
            AddHandler(value As DockItemActivatedEventHandler)
                [AddHandler](DockItemActivatedEvent, value)
            End AddHandler
            RemoveHandler(value As DockItemActivatedEventHandler)
                [RemoveHandler](DockItemActivatedEvent, value)
            End RemoveHandler
            RaiseEvent(sender As Object, e As RoutedEventArgs)
                [RaiseEvent](e)
            End RaiseEvent
        End Event
        ''' <summary>
        ''' The body is empty here, so no menu appears, whereas DevExpress shows the item's context
        ''' menu.
        ''' </summary>
        Public Sub ShowContextMenu(item As BaseLayoutItem)
        End Sub
        Friend Iterator Function AllGroups() As IEnumerable(Of LayoutGroup)
            Dim pending As New Stack(Of LayoutGroup)
            If LayoutRoot IsNot Nothing Then pending.Push(LayoutRoot)
            For Each fg In FloatGroups
                pending.Push(fg)
            Next
            While pending.Count > 0
                Dim group = pending.Pop()
                Yield group
                For Each child In group.Items.OfType(Of LayoutGroup)()
                    pending.Push(child)
                Next
            End While
        End Function
    End Class

    Public Module LayoutItemsHelper
        Public Function GetDockLayoutManager(item As DependencyObject) As DockLayoutManager
            Dim layoutItem = TryCast(item, BaseLayoutItem)
            If layoutItem?.Manager IsNot Nothing Then Return layoutItem.Manager
            Return DevExpress.Xpf.Core.Native.LayoutHelper.FindParentObject(Of DockLayoutManager)(item)
        End Function
    End Module

End Namespace

Namespace DevExpress.Xpf.Docking.Base
    Public Class DockItemEventArgs
        Inherits RoutedEventArgs
        Public Property Item As BaseLayoutItem
    End Class

    Public Class DockOperationStartingEventArgs
        Inherits DockItemEventArgs
        Public Property DockOperation As DockOperation
        Public Property Cancel As Boolean
    End Class

    Public Class DockOperationCompletedEventArgs
        Inherits DockItemEventArgs
        Public Property DockOperation As DockOperation
    End Class

    Public Class DockItemActivatedEventArgs
        Inherits DockItemEventArgs
    End Class

    Public Delegate Sub DockOperationStartingEventHandler(sender As Object, e As DockOperationStartingEventArgs)
    Public Delegate Sub DockOperationCompletedEventHandler(sender As Object, e As DockOperationCompletedEventArgs)
    Public Delegate Sub DockItemActivatedEventHandler(sender As Object, e As DockItemActivatedEventArgs)
End Namespace

Namespace DevExpress.Xpf.Docking.VisualElements
    Public Class psvContentControlBase
        Inherits ContentControl
        Public Property LayoutItem As Object
    End Class

    Public Class DockPane
        Inherits psvContentControlBase
        Public Shared ReadOnly FloatingActiveBorderBrushProperty As DependencyProperty = DependencyProperty.Register("FloatingActiveBorderBrush", GetType(Brush), GetType(DockPane))
        Public Property FloatingActiveBorderBrush As Brush
            Get
                Return GetValue(FloatingActiveBorderBrushProperty)
            End Get
            Set(value As Brush)
                SetValue(FloatingActiveBorderBrushProperty, value)
            End Set
        End Property
    End Class

    Public Class DockPaneHeaderPresenter
        Inherits ContentControl
    End Class

End Namespace

Namespace DevExpress.Xpf.Layout.Core
    Public Interface IView
        Property Container As Object
    End Interface

End Namespace

Namespace DevExpress.Xpf.Docking.Platform
    ''' <summary>Follows a drag in a layout view; OnCancel/OnComplete end it.</summary>
    Public Class LayoutViewRegularDragListener
        Public Property View As DevExpress.Xpf.Layout.Core.IView
        Public Overridable Sub OnCancel()
        End Sub
        Public Overridable Sub OnComplete()
        End Sub
    End Class

End Namespace

