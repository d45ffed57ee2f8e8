Imports System.Text
Imports ValmeZo
Imports ValmeZo.Language
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid
Imports DorsaVel.Reports

''' <summary>
''' A grid view whose helper may offer commands that change what the grid shows (filters).
''' </summary>
Public Interface IGridView
    ReadOnly Property AllowChanges As Boolean
End Interface

''' <summary>
''' The behaviour of a grid view (TableViewExtendido): its context menus, row double click and the
''' copy of its rows. The program's grids derive from it to add their own commands.
''' </summary>
Public Class GridViewHelperBase

    Public Sub New(view As IGridView)
        Me.View = view
        Dim dv = TryCast(view, DataViewBase)
        If dv IsNot Nothing Then AddHandler dv.ShowGridMenu, AddressOf OnShowGridMenu
        Dim gv = TryCast(view, GridViewBase)
        If gv IsNot Nothing Then AddHandler gv.RowDoubleClick, AddressOf OnRowDoubleClick
    End Sub

    Public ReadOnly Property View As IGridView

    Public ReadOnly Property GridView As IGridView
        Get
            Return View
        End Get
    End Property

    Public ReadOnly Property DataControl As GridControl
        Get
            Return TryCast(TryCast(View, DataViewBase)?.DataControl, GridControl)
        End Get
    End Property

    Public Overridable Sub OnRowDoubleClick(sender As Object, e As RowDoubleClickEventArgs)
    End Sub

    Protected Overridable Sub OnShowGridMenu(sender As Object, e As GridMenuEventArgs)
        If e.MenuType = GridMenuType.Column OrElse e.MenuType = GridMenuType.RowCell Then
            AddSingleColumnCommands(e, e.MenuInfo?.Column)
        End If
    End Sub

    ''' <summary>The commands the program adds to the menu of a column header or cell.</summary>
    Protected Overridable Sub AddSingleColumnCommands(e As GridMenuEventArgs, col As ColumnBase)
    End Sub

    Public Sub Copy(copyType As CopyTypes)
        Clipboard.SetDataObject(CreateDataObjectToCopy(copyType))
    End Sub

    ''' <summary>
    ''' The rows as tab-separated text with a header line: the selected row, or all the rows of the
    ''' grid when all are asked or none is selected.
    ''' </summary>
    Protected Overridable Function CreateDataObjectToCopy(copyType As CopyTypes) As DataObject
        Dim dv = TryCast(DataControl?.ItemsSource, DataView)
        If dv Is Nothing Then dv = TryCast(DataControl?.ItemsSource, DataTable)?.DefaultView
        Dim sb As New StringBuilder
        If dv IsNot Nothing Then
            Dim rows As IEnumerable(Of DataRowView) = dv.Cast(Of DataRowView)()
            If copyType = CopyTypes.Selection AndAlso TypeOf DataControl.SelectedItem Is DataRowView Then rows = {CType(DataControl.SelectedItem, DataRowView)}
            sb.AppendLine(String.Join(vbTab, dv.Table.Columns.Cast(Of DataColumn).Select(Function(c) c.Caption)))
            For Each r In rows
                sb.AppendLine(String.Join(vbTab, r.Row.ItemArray.Select(Function(v) If(v Is DBNull.Value, "", Convert.ToString(v)))))
            Next
        End If
        Return New DataObject(DataFormats.UnicodeText, sb.ToString())
    End Function

End Class

''' <summary>
''' Grid column helpers: the text of a value as the column's query column formats it.
''' </summary>
Public Module ExtensionesDeGridColumn
    Public Function FormatValue(column As ColumnBase, value As Object) As String
        Dim qc = TryCast(column?.DataContext, QueryColumnViewModel)?.Column
        Dim fmt = qc?.StringFormat
        If String.IsNullOrEmpty(fmt) OrElse Not TypeOf value Is IFormattable Then Return Convert.ToString(value)
        Return CType(value, IFormattable).ToString(fmt, Nothing)
    End Function
End Module

Namespace Reports

    ''' <summary>
    ''' The table view of a panel grid: it keeps its helper (CreateHelper, overridden by the
    ''' programs) and says whether the grid may change the panel's query (AllowChanges).
    ''' </summary>
    Public Class TableViewExtendido
        Inherits TableView
        Implements IGridView

        Public Shared ReadOnly AllowChangesProperty As DependencyProperty = DependencyProperty.Register(NameOf(AllowChanges), GetType(Boolean), GetType(TableViewExtendido), New PropertyMetadata(True))

        Public Sub New()
            Helper = CreateHelper()
        End Sub

        Public ReadOnly Property Helper As GridViewHelperBase

        Protected Overridable Function CreateHelper() As GridViewHelperBase
            Return New GridViewHelperBase(Me)
        End Function

        Public Property AllowChanges As Boolean Implements IGridView.AllowChanges
            Get
                Return GetValue(AllowChangesProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowChangesProperty, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Grid helper of a query panel: the cell menu of a dimension column filters the panel's query
    ''' by the cell's value (or excludes it), and moved columns keep the query's column order.
    ''' </summary>
    Public Class GridViewHelperForQueries
        Inherits GridViewHelperBase

        Public Sub New(view As IGridView)
            MyBase.New(view)
        End Sub

        Protected ReadOnly Property VisibleColumns As IEnumerable(Of GridColumnBase)
            Get
                Return If(DataControl?.Columns.Where(Function(c) c.Visible).Cast(Of GridColumnBase)(), Enumerable.Empty(Of GridColumnBase)())
            End Get
        End Property

        ''' <summary>
        ''' Puts a moved column at its new place among the visible ones and hands that order to the
        ''' query's columns. Dragged right within the headers, the column's own removal shifts the
        ''' later places left.
        ''' </summary>
        Protected Overridable Sub EnsureColumnCorrectIndex(col As QueryColumnViewModel, newVisibleIndex As Integer, moveFrom As HeaderPresenterType)
            Dim visible = col.Columns.Where(Function(c) c.Visible).ToList()
            If moveFrom = HeaderPresenterType.Headers AndAlso newVisibleIndex > visible.IndexOf(col.Column) Then newVisibleIndex -= 1
            visible.Remove(col.Column)
            visible.Insert(Math.Min(Math.Max(newVisibleIndex, 0), visible.Count), col.Column)
            col.Columns.EnsureSameVisibleOrder(visible)
        End Sub

        Protected Overrides Sub OnShowGridMenu(sender As Object, e As GridMenuEventArgs)
            If e.MenuType = GridMenuType.RowCell Then
                Dim cell = TryCast(e.MenuInfo, GridCellMenuInfo)
                Dim qc = TryCast(e.MenuInfo.Column?.DataContext, QueryColumnViewModel)?.Column
                Dim row = TryCast(cell?.Row, DataRowView)
                If qc IsNot Nothing AndAlso Not qc.IsMeasure AndAlso row IsNot Nothing AndAlso row.Row.Table.Columns.Contains(qc.FieldName) Then
                    AddSelectionCommandsForDimensionColumn(qc, row(qc.FieldName), e.MenuInfo.Menu)
                End If
            End If
            MyBase.OnShowGridMenu(sender, e)
        End Sub

        ''' <summary>
        ''' Filter the panel's query by the value, or exclude it: separator, select, separator,
        ''' exclude (the programs insert their sheet and report variants beside them).
        ''' </summary>
        Protected Overridable Sub AddSelectionCommandsForDimensionColumn(c As QueryColumn, value As Object, menu As DataControlPopupMenu)
            Dim predicates = c.Query?.Predicates
            Dim text = ExtensionesDeGridColumn.FormatValue(menu.MenuInfo?.Column, value)
            menu.Items.Add(New BarItemSeparator())
            menu.Items.Add(New BarButtonItem With {.Content = String.Format(Literals.SelectParameterInThisQuery, text),
                           .Command = New Comando(Sub() predicates?.FilterColumn(c, value, OperatorType.Equal), Function() GridView.AllowChanges)})
            menu.Items.Add(New BarItemSeparator())
            menu.Items.Add(New BarButtonItem With {.Content = String.Format(Literals.ExcludeParameterInThisQuery, text),
                           .Command = New Comando(Sub() predicates?.FilterColumn(c, value, OperatorType.NotEqual), Function() GridView.AllowChanges)})
        End Sub

    End Class

End Namespace
