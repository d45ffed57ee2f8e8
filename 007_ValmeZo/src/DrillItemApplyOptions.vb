' Describes how a drill item is applied to a data panel: which item, the drill mode, the selection
' filters carried over and the parent item. Every constructor is private, so instances come only
' from the four shared factories. Each factory picks the mode and reads the panel's selection or
' its drill hierarchy as needed. OwnPredicates then joins the item's own query predicates with
' those selection filters.
Imports RenreVo.QueryElements
Imports Sydadex.Sql

''' <summary>
''' Parámetros con los que se aplica un elemento de despliegue (DrillItem)
''' </summary>
Public Class DrillItemApplyOptions
    Private Sub New(item As DrillItem)
        _DrillItem = item
        _DrillMode = DrillMode.Start
        ' Starting a drill carries no selection, so the filters begin as an empty array instead of
        ' staying unset.
        _SelectionFilters = New PredicateSelectedRow() {}
    End Sub

    Private Sub New(item As DrillItem, panel As DataPanel)
        _DrillItem = item
        _ParentItem = panel.DrillItems.FindParentOf(item)
        _DrillMode = DrillMode.DrillUp
    End Sub

    Private Sub New(item As DrillItem, filters As IEnumerable(Of PredicateSelectedRow), parentItem As DrillItem, mode As Common.DrillMode)
        _DrillItem = item
        ' ToList takes a snapshot of the filters at creation time.
        _SelectionFilters = filters.EmptyIfNull.ToList
        _ParentItem = parentItem
        _DrillMode = mode
    End Sub

    Public ReadOnly Property DrillItem As DrillItem

    ''' <summary>
    ''' Filtros que se establecen al Aplicar el elemento como Predicados.
    ''' </summary>
    Private ReadOnly Property SelectionFilters As IEnumerable(Of PredicateSelectedRow)

    ''' <summary>
    ''' Si existe información que ayuda a filtrar, el elemento desde el que venimos
    ''' </summary>
    Public ReadOnly Property ParentItem As DrillItem

    Public ReadOnly Property OwnPredicates As IEnumerable(Of PredicateBase)
        Get
            ' The item's query predicates come first, followed by the selection filters as extra
            ' conditions.
            Return Me.DrillItem.Data.Predicates.Cast(Of PredicateBase) _
                                                                       .Concat(SelectionFilters)
        End Get
    End Property
    Public ReadOnly Property DrillMode As DrillMode

    Public Shared Function CreateDrillStart(item As DrillItem) As DrillItemApplyOptions
        Return New DrillItemApplyOptions(item)
    End Function
    Public Shared Function CreateDrillDownTo(item As DrillItem, panel As DataPanel) As DrillItemApplyOptions
        Return New DrillItemApplyOptions(item, panel.SelectionToPredicates, panel.DrillItems.FindParentOf(item), DrillMode.DrillDown)
    End Function
    Public Shared Function CreateDrillAcross(item As DrillItem, panel As DataPanel) As DrillItemApplyOptions
        ' Drilling across keeps the panel's selection but records no parent item.
        Return New DrillItemApplyOptions(item, panel.SelectionToPredicates, Nothing, DrillMode.DrillAcross)
    End Function
    Public Shared Function CreateDrillUpFrom(item As DrillItem, panel As DataPanel) As DrillItemApplyOptions
        Return New DrillItemApplyOptions(item, panel)
    End Function
End Class
