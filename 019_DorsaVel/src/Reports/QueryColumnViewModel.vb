Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports ValmeZo

Namespace Reports

    ''' <summary>
    ''' View model of one query column of a panel (a grid column or a chart series).
    ''' </summary>
    Public Class QueryColumnViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New(column As QueryColumn)
            Me.Column = column
        End Sub

        Public ReadOnly Property Column As QueryColumn

        Public Function Panel() As DataPanel
            Return Column.Panel()
        End Function

        ''' <summary>The collection the column belongs to (its query's columns).</summary>
        Public ReadOnly Property Columns As QueryColumnCollection
            Get
                Return Column.Query?.Columns
            End Get
        End Property

        ''' <summary>Whether the column may be edited from the view: the panel's query allows changes.</summary>
        Public Overridable ReadOnly Property IsEditAllowed As Boolean
            Get
                Dim p = Panel()
                Return p Is Nothing OrElse p.AllowChangesOnQuery
            End Get
        End Property

        ''' <summary>The position of the column among the visible ones of its collection (-1 when hidden).</summary>
        Public ReadOnly Property VisibleIndexCalculated As Integer
            Get
                If Columns Is Nothing OrElse Not Column.Visible Then Return -1
                Return Columns.Where(Function(c) c.Visible).ToList().IndexOf(Column)
            End Get
        End Property

        Public Sub RaisePropertyChanged(name As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub
    End Class

    ''' <summary>
    ''' The view models of the columns of a query, kept in step with the collection; ColumnTypeChanged
    ''' tells when a column turns from dimension to indicator or back.
    ''' </summary>
    Public Class QueryColumnViewModelCollection
        Inherits ObservableCollection(Of QueryColumnViewModel)

        Public Event ColumnTypeChanged As EventHandler

        Private ReadOnly Factory As Func(Of QueryColumn, QueryColumnViewModel)
        Public ReadOnly Property Columns As QueryColumnCollection

        Public Sub New(columns As QueryColumnCollection)
            Me.New(columns, Function(c) New QueryColumnViewModel(c))
        End Sub

        Public Sub New(columns As QueryColumnCollection, factory As Func(Of QueryColumn, QueryColumnViewModel))
            Me.Columns = columns
            Me.Factory = factory
            Reload()
            AddHandler columns.CollectionChanged, Sub() Reload()
        End Sub

        Private Sub Reload()
            For Each vm In Me
                RemoveHandler vm.Column.CalculatedColumnIsMeasureChanged, AddressOf OnColumnTypeChanged
            Next
            Clear()
            For Each c In Columns
                AddHandler c.CalculatedColumnIsMeasureChanged, AddressOf OnColumnTypeChanged
                Add(Factory(c))
            Next
        End Sub

        Private Sub OnColumnTypeChanged(sender As Object, e As EventArgs)
            RaiseEvent ColumnTypeChanged(sender, e)
        End Sub
    End Class

    ''' <summary>
    ''' The column view models of a query column collection, made by the constructor the program
    ''' registers (BellaLin registers its own) and kept one per collection.
    ''' </summary>
    Public Module MetodosColumnas

        Private ReadOnly Constructors As New Dictionary(Of Type, Func(Of Object, Object))
        Private ReadOnly Made As New ConditionalWeakTable(Of QueryColumnCollection, QueryColumnViewModelCollection)

        Public Sub RegisterViewModelsConstructor(Of T)(constructor As Func(Of T, QueryColumnViewModelCollection))
            Constructors(GetType(T)) = Function(o) constructor(CType(o, T))
        End Sub

        <Extension>
        Public Function ViewModels(columns As QueryColumnCollection) As QueryColumnViewModelCollection
            Return Made.GetValue(columns, Function(c)
                                              Dim ctor As Func(Of Object, Object) = Nothing
                                              If Constructors.TryGetValue(GetType(QueryColumnCollection), ctor) Then Return CType(ctor(c), QueryColumnViewModelCollection)
                                              Return New QueryColumnViewModelCollection(c)
                                          End Function)
        End Function

    End Module

End Namespace

Namespace Reports

    ''' <summary>
    ''' Several columns shown as one grid column (a hierarchical table's tree column); it stands at
    ''' the place of its first column.
    ''' </summary>
    Public Class HierarchicalColumnCombinationViewModel
        Inherits QueryColumnViewModel

        Public Sub New(columns As IEnumerable(Of QueryColumnViewModel))
            MyBase.New(columns.First().Column)
            ColumnsViewModels = columns.ToList()
        End Sub

        Public ReadOnly Property ColumnsViewModels As IEnumerable(Of QueryColumnViewModel)
    End Class

    ''' <summary>
    ''' The state of the data rows a data input panel shows (added, modified, deleted), set on each
    ''' row element of the grid as the attached RowState, for the grid's row style.
    ''' </summary>
    Public NotInheritable Class RowStateHelper

        Public Shared ReadOnly RowStateProperty As DependencyProperty = DependencyProperty.RegisterAttached("RowState", GetType(DataRowState), GetType(RowStateHelper), New PropertyMetadata(DataRowState.Unchanged))

        Public Shared Function GetRowState(element As DependencyObject) As DataRowState
            Return element.GetValue(RowStateProperty)
        End Function

        Public Shared Sub SubscribeRowsData(panel As DataPanel, rootRowsContainer As Object)
            Dim root = TryCast(rootRowsContainer, DependencyObject)
            If panel Is Nothing OrElse Not panel.EsPanelDataInput OrElse root Is Nothing Then Return
            Dim pending As New Queue(Of DependencyObject)({root})
            While pending.Count > 0
                Dim d = pending.Dequeue()
                Dim rv = TryCast(TryCast(d, FrameworkElement)?.DataContext, DataRowView)
                If rv IsNot Nothing Then d.SetValue(RowStateProperty, rv.Row.RowState)
                For i = 0 To System.Windows.Media.VisualTreeHelper.GetChildrenCount(d) - 1
                    pending.Enqueue(System.Windows.Media.VisualTreeHelper.GetChild(d, i))
                Next
            End While
        End Sub

    End Class

End Namespace
