' Implements a code-built editor for a query's sort order, synchronized two ways with OrderBy.
' ReadOrder copies each incoming IColumnOrder into Rows and then writes the copies back. Each add
' or remove in Rows writes a fresh list through WriteOrder. The Writing flag stops the two
' directions from triggering each other. AvailableColumns only fills the column chooser.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports ValmeZo

Namespace Reports

''' <summary>
''' Edits the order of a query (<see cref="OrderBy"/>): a column of <see cref="AvailableColumns"/> joins the
''' list ascending, each row's mode can be changed, and the selected row can leave the list.
''' </summary>
Public Class ControlOrdenacionConsulta
    Inherits UserControl

    ''' <summary>
    ''' The callback sets the chooser's ItemsSource straight from the new value, so a Nothing value
    ''' empties the chooser.
    ''' </summary>
    Public Shared ReadOnly AvailableColumnsProperty As DependencyProperty = DependencyProperty.Register(NameOf(AvailableColumns), GetType(IEnumerable(Of NameWithIcon)), GetType(ControlOrdenacionConsulta),
        New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, ControlOrdenacionConsulta).Columns.ItemsSource = DirectCast(e.NewValue, IEnumerable(Of NameWithIcon))))
    ''' <summary>
    ''' This property binds two-way by default, so each list written by WriteOrder reaches the bound
    ''' source without any setting on the binding.
    ''' </summary>
    Public Shared ReadOnly OrderByProperty As DependencyProperty = DependencyProperty.Register(NameOf(OrderBy), GetType(IEnumerable(Of IColumnOrder)), GetType(ControlOrdenacionConsulta),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) DirectCast(d, ControlOrdenacionConsulta).ReadOrder()))

    Public Property AvailableColumns As IEnumerable(Of NameWithIcon)
        Get
            Return GetValue(AvailableColumnsProperty)
        End Get
        Set(value As IEnumerable(Of NameWithIcon))
            SetValue(AvailableColumnsProperty, value)
        End Set
    End Property

    Public Property OrderBy As IEnumerable(Of IColumnOrder)
        Get
            Return GetValue(OrderByProperty)
        End Get
        Set(value As IEnumerable(Of IColumnOrder))
            SetValue(OrderByProperty, value)
        End Set
    End Property

    ' The rows are copies: the mode edited in the grid changes the objects the last written OrderBy holds.
    Private ReadOnly Rows As New ObservableCollection(Of ColumnOrder)
    Private ReadOnly Columns As New ComboBox With {.DisplayMemberPath = NameOf(NameWithIcon.Name), .MinWidth = 150}
    Private ReadOnly Grid As New DataGrid With {.CanUserAddRows = False, .CanUserDeleteRows = False, .AutoGenerateColumns = True}
    ''' <summary>
    ''' Writing is True while Rows is being rebuilt or OrderBy is being written. It stops the
    ''' CollectionChanged handler and the OrderBy callback from re-entering each other in a loop.
    ''' </summary>
    Private Writing As Boolean

    Public Sub New()
        Grid.ItemsSource = Rows
        Dim add As New Button With {.Content = ValmeZo.Language.Literals.Add, .Margin = New Thickness(4, 0, 0, 0)}
        AddHandler add.Click, Sub()
                                  Dim col = TryCast(Columns.SelectedItem, NameWithIcon)
                                  ' A new row always starts Ascending. The same column can be
                                  ' added more than once, giving separate rows.
                                  If col IsNot Nothing Then Rows.Add(New ColumnOrder With {.ColumnName = col.Name, .OrderMode = OrderMode.Asc})
                              End Sub
        Dim remove As New Button With {.Content = ValmeZo.Language.Literals.Delete, .Margin = New Thickness(4, 0, 0, 0)}
        AddHandler remove.Click, Sub()
                                     Dim row = TryCast(Grid.SelectedItem, ColumnOrder)
                                     If row IsNot Nothing Then Rows.Remove(row)
                                 End Sub
        Dim bar As New StackPanel With {.Orientation = Orientation.Horizontal, .Margin = New Thickness(0, 0, 0, 4)}
        bar.Children.Add(Columns)
        bar.Children.Add(add)
        bar.Children.Add(remove)
        Dim layout As New DockPanel
        DockPanel.SetDock(bar, Dock.Top)
        layout.Children.Add(bar)
        layout.Children.Add(Grid)
        Content = layout
        ' Only adds, removes and clears raise CollectionChanged. A mode edited in the grid writes
        ' no new list.
        AddHandler Rows.CollectionChanged, Sub()
                                               If Not Writing Then WriteOrder()
                                           End Sub
    End Sub

    Private Sub WriteOrder()
        Writing = True
        ' Each call builds a new List, so the bound source receives a new instance and the OrderBy
        ' callback fires. That callback returns at once because Writing is True.
        OrderBy = Rows.Cast(Of IColumnOrder).ToList
        Writing = False
    End Sub

    Private Sub ReadOrder()
        If Writing Then Return
        Writing = True
        ' With Writing set, Clear and each Add leave OrderBy untouched. For example, an incoming
        ' [A Asc, B Desc] gives two copied rows and then a single write of both.
        Rows.Clear()
        For Each o In OrderBy.EmptyIfNull
            Rows.Add(New ColumnOrder With {.ColumnName = o.ColumnName, .OrderMode = o.OrderMode})
        Next
        Writing = False
        ' The copies are what the grid edits: the value given back holds them.
        If OrderBy IsNot Nothing Then WriteOrder()
    End Sub

End Class

End Namespace
