Imports System.ComponentModel
Imports System.Collections.Specialized

Namespace Reports

    ''' <summary>
    ''' A panel content (grid, chart) whose selected rows can be cleared or set from the panel's
    ''' selection.
    ''' </summary>
    Public Interface IControlConSeleccion
        Sub ClearSelection()
        Sub SetSeleccion(rowViews As IEnumerable(Of DataRowView))
    End Interface

    ''' <summary>
    ''' A view that a DataPanelControl shows for one kind of panel; Actualizar redraws it from the
    ''' panel's data.
    ''' </summary>
    Public Interface IPanelContentView
        ReadOnly Property UpdateOnActivateView As Boolean
        Sub Actualizar()
    End Interface

    ''' <summary>
    ''' The container of a panel grid (the panel view): keeps the grid layout across re-docking
    ''' and takes the drag-overs the grid left unhandled.
    ''' </summary>
    Public Interface IDataGridViewContenedor
        Sub SaveLayout()
        Sub RestoreLayout()
        Sub Grid_PreviewDragOverUnHandled(sender As Object, e As DragEventArgs)
        ReadOnly Property AdornerArea As System.Windows.Media.Visual
    End Interface

End Namespace

''' <summary>
''' A filtered view of a list that a binding can show: enumerates the source items the Filter
''' takes (all when Filter is Nothing) and tells the binding when the filter changes.
''' </summary>
Public Class GenericCollectionView(Of T)
    Implements IEnumerable(Of T), INotifyCollectionChanged

    Private ReadOnly Source As IEnumerable(Of T)
    Private _Filter As Func(Of T, Boolean)

    Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

    Public Sub New(source As IEnumerable(Of T))
        Me.Source = If(source, Enumerable.Empty(Of T)())
    End Sub

    Public Property Filter As Func(Of T, Boolean)
        Get
            Return _Filter
        End Get
        Set(value As Func(Of T, Boolean))
            _Filter = value
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Set
    End Property

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return If(_Filter Is Nothing, Source, Source.Where(_Filter)).GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class
