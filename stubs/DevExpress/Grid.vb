' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports DevExpress.Xpf.Bars
Imports DevExpress.Data

Namespace DevExpress.Data
    ''' <summary>
    ''' Imitates the DevExpress grid as stored values only. Columns, views, summary items and menu
    ''' types live in dependency properties and collections, but nothing sorts, groups, summarizes,
    ''' draws rows or raises the declared events. GridControl, its View and its Columns are never
    ''' linked to one another here.
    ''' </summary>
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum
    Public Enum SummaryItemType
        None
        Count
        Sum
        Min
        Max
    End Enum
End Namespace

Namespace DevExpress.Xpf.Grid
    Public Enum ColumnGroupInterval
        [Default]
        Value
        [Date]
        DateMonth
        DateYear
    End Enum
    Public Enum ColumnSortMode
        [Default]
        Value
        DisplayText
    End Enum
    Public Enum GridMenuType
        Column
        RowCell
        GroupPanel
        TotalSummary
        GroupSummary
    End Enum
    Public Enum HeaderPresenterType
        Headers
        GroupPanel
    End Enum
    Public Class ColumnBase
        Inherits ContentControl
        Public Shared ReadOnly FieldNameProperty As DependencyProperty = DependencyProperty.Register("FieldName", GetType(String), GetType(ColumnBase))
        Public Property FieldName As String
            Get
                Return GetValue(FieldNameProperty)
            End Get
            Set(value As String)
                SetValue(FieldNameProperty, value)
            End Set
        End Property
        Public Shared ReadOnly HeaderProperty As DependencyProperty = DependencyProperty.Register("Header", GetType(Object), GetType(ColumnBase))
        Public Property Header As Object
            Get
                Return GetValue(HeaderProperty)
            End Get
            Set(value As Object)
                SetValue(HeaderProperty, value)
            End Set
        End Property
        Public Shared ReadOnly BindingProperty As DependencyProperty = DependencyProperty.Register("Binding", GetType(System.Windows.Data.BindingBase), GetType(ColumnBase))
        Public Property Binding As System.Windows.Data.BindingBase
            Get
                Return GetValue(BindingProperty)
            End Get
            Set(value As System.Windows.Data.BindingBase)
                SetValue(BindingProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ReadOnlyProperty As DependencyProperty = DependencyProperty.Register("ReadOnly", GetType(Boolean), GetType(ColumnBase))
        Public Property [ReadOnly] As Boolean
            Get
                Return GetValue(ReadOnlyProperty)
            End Get
            Set(value As Boolean)
                SetValue(ReadOnlyProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SortOrderProperty As DependencyProperty = DependencyProperty.Register("SortOrder", GetType(ColumnSortOrder), GetType(ColumnBase))
        Public Property SortOrder As ColumnSortOrder
            Get
                Return GetValue(SortOrderProperty)
            End Get
            Set(value As ColumnSortOrder)
                SetValue(SortOrderProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Without metadata this defaults to 0 in this stub, whereas DevExpress uses -1 for a
        ''' column that takes no part in sorting.
        ''' </summary>
        Public Shared ReadOnly SortIndexProperty As DependencyProperty = DependencyProperty.Register("SortIndex", GetType(Integer), GetType(ColumnBase))
        Public Property SortIndex As Integer
            Get
                Return GetValue(SortIndexProperty)
            End Get
            Set(value As Integer)
                SetValue(SortIndexProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Defaults to False here, unlike DevExpress, where a column is visible unless hidden, so
        ''' reading Visible on a column that was never set gives False.
        ''' </summary>
        Public Shared ReadOnly VisibleProperty As DependencyProperty = DependencyProperty.Register("Visible", GetType(Boolean), GetType(ColumnBase))
        Public Property Visible As Boolean
            Get
                Return GetValue(VisibleProperty)
            End Get
            Set(value As Boolean)
                SetValue(VisibleProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SortModeProperty As DependencyProperty = DependencyProperty.Register("SortMode", GetType(ColumnSortMode), GetType(ColumnBase))
        Public Property SortMode As ColumnSortMode
            Get
                Return GetValue(SortModeProperty)
            End Get
            Set(value As ColumnSortMode)
                SetValue(SortModeProperty, value)
            End Set
        End Property
    End Class

    Public Class GridColumnBase
        Inherits ColumnBase
        Public Shared ReadOnly GroupIntervalProperty As DependencyProperty = DependencyProperty.Register("GroupInterval", GetType(ColumnGroupInterval), GetType(GridColumnBase))
        Public Property GroupInterval As ColumnGroupInterval
            Get
                Return GetValue(GroupIntervalProperty)
            End Get
            Set(value As ColumnGroupInterval)
                SetValue(GroupIntervalProperty, value)
            End Set
        End Property
    End Class

    Public Class GridColumn
        Inherits GridColumnBase
        Public Shared ReadOnly WidthProperty As DependencyProperty = DependencyProperty.Register("Width", GetType(GridLength), GetType(GridColumn))
        Public Property Width As GridLength
            Get
                Return GetValue(WidthProperty)
            End Get
            Set(value As GridLength)
                SetValue(WidthProperty, value)
            End Set
        End Property
    End Class

    Public Class GridSummaryItem
        Inherits DependencyObject
        Public Shared ReadOnly FieldNameProperty As DependencyProperty = DependencyProperty.Register("FieldName", GetType(String), GetType(GridSummaryItem))
        Public Property FieldName As String
            Get
                Return GetValue(FieldNameProperty)
            End Get
            Set(value As String)
                SetValue(FieldNameProperty, value)
            End Set
        End Property
        Public Shared ReadOnly DisplayFormatProperty As DependencyProperty = DependencyProperty.Register("DisplayFormat", GetType(String), GetType(GridSummaryItem))
        Public Property DisplayFormat As String
            Get
                Return GetValue(DisplayFormatProperty)
            End Get
            Set(value As String)
                SetValue(DisplayFormatProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SummaryTypeProperty As DependencyProperty = DependencyProperty.Register("SummaryType", GetType(SummaryItemType), GetType(GridSummaryItem))
        Public Property SummaryType As SummaryItemType
            Get
                Return GetValue(SummaryTypeProperty)
            End Get
            Set(value As SummaryItemType)
                SetValue(SummaryTypeProperty, value)
            End Set
        End Property
    End Class

    Public Class DataViewBase
        Inherits Control
        ''' <summary>
        ''' Nothing here fills this in, because setting GridControl.View does not link the view
        ''' back. TableView.Grid therefore gives Nothing unless a caller sets DataControl, whereas
        ''' DevExpress connects the two.
        ''' </summary>
        Public Property DataControl As DataControlBase
        Public Property RootRowsContainer As Object
        Protected Overridable Sub RaiseBeforeLayoutRefresh(e As DevExpress.Xpf.Core.CancelRoutedEventArgs)
        End Sub
    End Class

    Public Class GridViewBase
        Inherits DataViewBase
        ''' <summary>
        ''' This flag, AllowSorting and IsColumnMenuEnabled all default to False here, while
        ''' DevExpress views start with the group panel shown, sorting allowed and the column menu
        ''' enabled.
        ''' </summary>
        Public Shared ReadOnly ShowGroupPanelProperty As DependencyProperty = DependencyProperty.Register("ShowGroupPanel", GetType(Boolean), GetType(GridViewBase))
        Public Property ShowGroupPanel As Boolean
            Get
                Return GetValue(ShowGroupPanelProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowGroupPanelProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AllowSortingProperty As DependencyProperty = DependencyProperty.Register("AllowSorting", GetType(Boolean), GetType(GridViewBase))
        Public Property AllowSorting As Boolean
            Get
                Return GetValue(AllowSortingProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowSortingProperty, value)
            End Set
        End Property
        Public Shared ReadOnly IsColumnMenuEnabledProperty As DependencyProperty = DependencyProperty.Register("IsColumnMenuEnabled", GetType(Boolean), GetType(GridViewBase))
        Public Property IsColumnMenuEnabled As Boolean
            Get
                Return GetValue(IsColumnMenuEnabledProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsColumnMenuEnabledProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Declared but never raised in this stub, while DevExpress raises it when a row is
        ''' double-clicked.
        ''' </summary>
        Public Event RowDoubleClick As RowDoubleClickEventHandler
    End Class

    Public Class TableView
        Inherits GridViewBase
        Public Shared ReadOnly AutoWidthProperty As DependencyProperty = DependencyProperty.Register("AutoWidth", GetType(Boolean), GetType(TableView))
        Public Property AutoWidth As Boolean
            Get
                Return GetValue(AutoWidthProperty)
            End Get
            Set(value As Boolean)
                SetValue(AutoWidthProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AllowBandMovingProperty As DependencyProperty = DependencyProperty.Register("AllowBandMoving", GetType(Boolean), GetType(TableView))
        Public Property AllowBandMoving As Boolean
            Get
                Return GetValue(AllowBandMovingProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowBandMovingProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AllowBandResizingProperty As DependencyProperty = DependencyProperty.Register("AllowBandResizing", GetType(Boolean), GetType(TableView))
        Public Property AllowBandResizing As Boolean
            Get
                Return GetValue(AllowBandResizingProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowBandResizingProperty, value)
            End Set
        End Property
        Public ReadOnly Property Grid As GridControl
            Get
                Return TryCast(DataControl, GridControl)
            End Get
        End Property
    End Class

    Public Class DataControlBase
        Inherits Control
        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Object), GetType(DataControlBase))
        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(Object), GetType(DataControlBase))
        Public Property SelectedItem As Object
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property
        Public Shared ReadOnly CurrentItemProperty As DependencyProperty = DependencyProperty.Register("CurrentItem", GetType(Object), GetType(DataControlBase))
        Public Property CurrentItem As Object
            Get
                Return GetValue(CurrentItemProperty)
            End Get
            Set(value As Object)
                SetValue(CurrentItemProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Only stored: neither this nor ColumnGeneratorTemplate adds anything to Columns here,
        ''' unlike DevExpress, which generates one column per source item.
        ''' </summary>
        Public Shared ReadOnly ColumnsSourceProperty As DependencyProperty = DependencyProperty.Register("ColumnsSource", GetType(Object), GetType(DataControlBase))
        Public Property ColumnsSource As Object
            Get
                Return GetValue(ColumnsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ColumnsSourceProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AutoGenerateColumnsProperty As DependencyProperty = DependencyProperty.Register("AutoGenerateColumns", GetType(AutoGenerateColumnsMode), GetType(DataControlBase))
        Public Property AutoGenerateColumns As AutoGenerateColumnsMode
            Get
                Return GetValue(AutoGenerateColumnsProperty)
            End Get
            Set(value As AutoGenerateColumnsMode)
                SetValue(AutoGenerateColumnsProperty, value)
            End Set
        End Property
        Public ReadOnly Property Columns As ObservableCollection(Of GridColumn) = New ObservableCollection(Of GridColumn)
        Public Event AutoGeneratingColumn As AutoGeneratingColumnEventHandler
        ''' <summary>
        ''' Treats the handle as an index into ItemsSource when that is an IList. With three items,
        ''' handle 2 gives the third item, handles 3 and -1 give Nothing, and a source that is not a
        ''' list also gives Nothing. DevExpress maps handles through the sorted, filtered and
        ''' grouped rows, with negative handles for group rows.
        ''' </summary>
        Public Function GetRow(rowHandle As Integer) As Object
            Dim items = TryCast(ItemsSource, IList)
            If items Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= items.Count Then Return Nothing
            Return items(rowHandle)
        End Function
    End Class

    Public Enum AutoGenerateColumnsMode
        None
        AddNew
    End Enum
    Public Class GridControl
        Inherits DataControlBase
        Public Shared ReadOnly ViewProperty As DependencyProperty = DependencyProperty.Register("View", GetType(DataViewBase), GetType(GridControl))
        Public Property View As DataViewBase
            Get
                Return GetValue(ViewProperty)
            End Get
            Set(value As DataViewBase)
                SetValue(ViewProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AutoExpandAllGroupsProperty As DependencyProperty = DependencyProperty.Register("AutoExpandAllGroups", GetType(Boolean), GetType(GridControl))
        Public Property AutoExpandAllGroups As Boolean
            Get
                Return GetValue(AutoExpandAllGroupsProperty)
            End Get
            Set(value As Boolean)
                SetValue(AutoExpandAllGroupsProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' These only hold summary items, and no summary values are computed or shown, unlike
        ''' DevExpress.
        ''' </summary>
        Public ReadOnly Property GroupSummary As ObservableCollection(Of GridSummaryItem) = New ObservableCollection(Of GridSummaryItem)
        Public ReadOnly Property TotalSummary As ObservableCollection(Of GridSummaryItem) = New ObservableCollection(Of GridSummaryItem)
    End Class

    Public Class AutoGeneratingColumnEventArgs
        Inherits RoutedEventArgs
        Public Sub New(column As GridColumn)
            Me.Column = column
        End Sub
        Public Property Column As GridColumn
        Public Property Cancel As Boolean
    End Class

    Public Delegate Sub AutoGeneratingColumnEventHandler(sender As Object, e As AutoGeneratingColumnEventArgs)
    Public Class HitInfoBase
        Public Property RowHandle As Integer
    End Class

    Public Class RowDoubleClickEventArgs
        Inherits RoutedEventArgs
        Public Property HitInfo As HitInfoBase
    End Class

    Public Delegate Sub RowDoubleClickEventHandler(sender As Object, e As RowDoubleClickEventArgs)
    Public Class DataControlPopupMenu
        Inherits PopupMenu
        Public Property MenuInfo As GridMenuInfo
    End Class

    Public Class GridMenuInfo
        Public Property Menu As DataControlPopupMenu
        Public Property MenuType As GridMenuType
        Public Property Column As ColumnBase
    End Class

    Public Class GridCellMenuInfo
        Inherits GridMenuInfo
        Public Property Row As Object
    End Class

    Public Class GridMenuEventArgs
        Inherits RoutedEventArgs
        Public Property MenuInfo As GridMenuInfo
        Public Property MenuType As GridMenuType
    End Class

    Public Delegate Sub GridMenuEventHandler(sender As Object, e As GridMenuEventArgs)
    Public Class CustomRowAppearanceEventArgs
        Inherits RoutedEventArgs
        Public Property RowHandle As Integer
        Public Property [Property] As DependencyProperty
        Public Property Result As Object
    End Class

    Public Delegate Sub CustomRowAppearanceEventHandler(sender As Object, e As CustomRowAppearanceEventArgs)
End Namespace

