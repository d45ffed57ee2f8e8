' A tree node that wraps one UserBusinessItem, either a folder or an item, inside a dashboard's
' user-item tree. The constructor sets the node's text, icon, child source and command lists. It
' also builds child nodes of this same type, which share the dashboard and receiver. Commands
' create, edit, delete or send items to the receiver. The INodeContainer members write additions,
' insertions and removals into the wrapped item's children, and OnItemOperationCompleted then
' calls the dashboard's change notification. Dragging exports the item's ActualBusinessItem, or
' those of every droppable selected node when the selection is shared.
Imports DorsaVel.ExtensionesDeBusinessItem
Imports DorsaVel.ExtensionesDeItemsControls
Imports DorsaVel.ExtensionesDeNodeReorganizable
Imports Sydadex.Sql.ExtensionesDeBusinessItem
Imports Sydadex.Sql.ExtensionesDeEnumerable
Imports DorsaVel.Paneles
Imports ValmeZo
Imports System.Windows
Imports System.Windows.Input

Namespace BellaLin.View
Public Class NodeReportBusinessItem
    Inherits Wpf.Nodo
    Implements Wpf.INodeContainer(Of UserBusinessItem), Wpf.INodeReorganizable(Of UserBusinessItem), Wpf.INodeContainerOnItemOperations(Of UserBusinessItem)
    Implements Wpf.INodeContainerRejectChildren(Of UserBusinessItem)

    ''' <summary>
    ''' The wrapped item, assigned only in the constructor; Item, the child list, the text and the
    ''' icon all read from it.
    ''' </summary>
    Private _UserBusinessItem As UserBusinessItem

    Private ReadOnly Property Item As UserBusinessItem Implements Wpf.INodeReorganizable(Of Common.UserBusinessItem).Item
        Get
            Return _UserBusinessItem
        End Get
    End Property

    Friend ReadOnly Dashboard As Common.Dashboard
    ''' <summary>
    ''' True for non-folder items, so only folders accept dropped children by default.
    ''' </summary>
    Private _RejectChildrenByDefault As Boolean

    ReadOnly Property RejectChildrenByDefault As Boolean Implements Wpf.INodeContainerRejectChildren(Of Common.UserBusinessItem).RejectChildrenByDefault
        Get
            Return _RejectChildrenByDefault
        End Get
    End Property

    Private _RejectChildrenInAnyCase As Boolean
    ReadOnly Property RejectChildrenInAnyCase As Boolean Implements Wpf.INodeContainerRejectChildren(Of UserBusinessItem).RejectChildrenInAnyCase
        Get
            Return _RejectChildrenInAnyCase
        End Get
    End Property

    Sub New(obj As UserBusinessItem, dashboard As Common.Dashboard, receptor As Wpf.Reports.IBusinessItemReceiver)
        _UserBusinessItem = obj
        Me.Dashboard = dashboard
        Me.Receptor = receptor
        _RejectChildrenByDefault = Not obj.EsCarpeta
        ActualizarTexto()
        ActualizarIcono()
        ' Every child node is built with the same dashboard and receiver; the cast requires each
        ' child object to be a UserBusinessItem.
        Me.ConstructorNodos = Function(o) New NodeReportBusinessItem(CType(o, UserBusinessItem), dashboard, receptor)

        ' The lambda captures obj, so the children are read from the item each time the getter
        ' runs, not copied here.
        Me.ObtenedorHijos = Function() obj.Items.EmptyIfNull
        Me.Comandos = {PropertiesCommand}
        ' Only non-folder items read children automatically, send themselves to the receiver on
        ' double-click and offer the pass-to-query command.
        If Not obj.EsCarpeta Then
            Me.AutoLeerHijos = True
            Me.ComandoDobleClick = Me.MoveToQueryCommand
            Me.Comandos = Comandos.Concat({Me.MoveToQueryCommand})
        End If

        ' The menu order ends up as Properties, then PassToQuery (non-folders only), then the
        ' documentation commands, then NewBusinessItem, NewFolder and Delete.
        Me.Comandos = Comandos.Concat(Wpf.ExtensionesDeDocumentable.DocumentationCommands(obj))
        Me.Comandos = Comandos.Concat({NewBusinessItemCommand, NewFolderCommand, DeleteCommand})
        Me.ComandoSup = DeleteCommand
        ' These commands act on the whole selection rather than on this node alone.
        Me.ComandosGrupoSeleccionado = {MoveAllToQueryCommand, DeleteSelectedCommand}


    End Sub

    ''' <summary>
    ''' MoveToQuery hands the wrapped item to this receiver.
    ''' </summary>
    Private ReadOnly Receptor As Wpf.Reports.IBusinessItemReceiver


    ''' <summary>
    ''' Instance field initializers run before the constructor body, so these commands already exist
    ''' when the constructor puts them into the lists.
    ''' </summary>
    Friend ReadOnly NewBusinessItemCommand As New Wpf.Comando(Common.Language.Literals.NewBusinessItem, AddressOf NewBusinessItem)
    Friend ReadOnly NewFolderCommand As New Wpf.Comando(Common.Language.Literals.NewFolder, AddressOf NewFolder)

    ''' <summary>
    ''' The new item is added under this node only if the properties editor returns True; if the
    ''' user cancels, it is discarded.
    ''' </summary>
    Private Sub NewBusinessItem()
        Dim newItem = New UserBusinessItem
        If PanelUserBusinessItemProperties.EditUserBusinessItem(newItem, Dashboard) Then
            Me.DropItem(newItem)
        End If
    End Sub
    ''' <summary>
    ''' An empty or null name cancels the folder creation.
    ''' </summary>
    Private Sub NewFolder()
        Dim newItem = New UserBusinessItem
        newItem.Name = PanelCampoTexto.AskText(ValmeZo.Language.Literals.FolderNameColon, ValmeZo.Language.Literals.Folder, "")
        If newItem.Name.IsNotNullOrEmpty Then
            Me.DropItem(newItem)
        End If
    End Sub

    Private ReadOnly MoveToQueryCommand As New Wpf.Comando(
        Common.Language.Literals.PassToQuery, AddressOf MoveToQuery)
    Private ReadOnly MoveAllToQueryCommand As New Wpf.Comando(Common.Language.Literals.PassAllToQuery, AddressOf MoveAllToQuery)

    ''' <summary>
    ''' Both delete commands run DeleteAsking, which looks at the tree's current selection rather
    ''' than only at this node.
    ''' </summary>
    Private ReadOnly DeleteCommand As New Wpf.Comando(
        Common.Language.Literals.Delete, AddressOf DeleteAsking) With {
            .Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}
    Private ReadOnly DeleteSelectedCommand As New Wpf.Comando(
        Common.Language.Literals.DeleteSelected, AddressOf DeleteAsking) With {
            .Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}
    Private ReadOnly PropertiesCommand As New Wpf.Comando(Common.Language.Literals.Properties, AddressOf Properties)


    Private Sub MoveToQuery()
        Receptor.RecibirObjeto(Me.Item)
    End Sub
    ''' <summary>
    ''' Folders in the selection are skipped; each remaining node sends its own item through its own
    ''' receiver.
    ''' </summary>
    Private Sub MoveAllToQuery()
        For Each node In Me.TreeView.SelectedItems(Of NodeReportBusinessItem)
            If Not node.Item.EsCarpeta() Then
                node.MoveToQuery()
            End If
        Next
    End Sub
    ''' <summary>
    ''' With two or more nodes selected, one confirmation covers all of them. Otherwise the question
    ''' names this node as a folder or an item, with its text, and only this node is removed. For
    ''' example, three selected nodes give one question and three RemoveFromParent calls.
    ''' </summary>
    Private Sub DeleteAsking()
        ' ToList takes a snapshot, so removing nodes inside the loop does not change the sequence
        ' being enumerated.
        Dim nodos = Me.TreeView.SelectedItems(Of NodeReportBusinessItem).ToList
        If nodos.Count > 1 Then
            If Common.UserInteraction.Question(ValmeZo.Language.Literals.AskWantDeleteAllSelectedBusinessItems) Then
                For Each nodo In nodos
                    nodo.RemoveFromParent()
                Next
            End If
        Else
            If Common.UserInteraction.Question(String.Format(ValmeZo.Language.Literals.AskWantRemoveParameterParameterBetweenQuotes,
                                                If(Me.Item.EsCarpeta, ValmeZo.Language.Literals.TheFolderLowerCase, ValmeZo.Language.Literals.TheBusinessItemLowerCase), Texto)) Then
                Me.RemoveFromParent()
            End If
        End If
    End Sub

    Private Sub ActualizarTexto()
        Texto = Me.Item.CurrentLocalizedName
    End Sub
    Private Sub ActualizarIcono()
        Icono = Me.Item.Icono
    End Sub
    ''' <summary>
    ''' Folders can only be renamed; any other item opens the full properties editor.
    ''' </summary>
    Private Sub Properties()
        If Me.Item.EsCarpeta Then
            FolderProperties()
        Else
            If PanelUserBusinessItemProperties.EditUserBusinessItem(Me.Item, Dashboard) Then
                ' Assigning the property to itself runs its setter again with the current value
                ' after an edit.
                Dashboard.UserBusinessItems = Dashboard.UserBusinessItems
                ActualizarTexto()
                ActualizarIcono()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The current name is prefilled; an empty answer keeps the old name, and the icon is left as
    ''' it was.
    ''' </summary>
    Private Sub FolderProperties()
        Dim folderName = PanelCampoTexto.AskText(ValmeZo.Language.Literals.FolderNameColon, ValmeZo.Language.Literals.Folder, Me.Item.Name)
        If folderName.IsNotNullOrEmpty Then
            Me.Item.Name = folderName
            ActualizarTexto()
        End If
    End Sub


    ''' <summary>
    ''' Each add and insert, here and in NodesReportBusinessItems, calls the dashboard's
    ''' RemoveIfExistsUserBusinessItem before placing the item.
    ''' </summary>
    Public Sub AddItemInModel(item As UserBusinessItem) Implements Wpf.INodeContainer(Of Common.UserBusinessItem).AddItemInModel
        Dashboard.RemoveIfExistsUserBusinessItem(item)
        Me.Item.AddItem(item)
    End Sub

    ''' <summary>
    ''' itemIndex is an existing sibling that marks the position, not a numeric index.
    ''' </summary>
    Sub InsertItemInModel(item As UserBusinessItem, itemIndex As UserBusinessItem) Implements Wpf.INodeContainer(Of Common.UserBusinessItem).InsertItemInModel
        Dashboard.RemoveIfExistsUserBusinessItem(item)
        Me.Item.InsertItem(item, itemIndex)
    End Sub

    ''' <summary>
    ''' Removal only changes this item's children and makes no dashboard call.
    ''' </summary>
    Sub RemoveItemFromModel(item As UserBusinessItem) Implements Wpf.INodeContainer(Of Common.UserBusinessItem).RemoveItemFromModel
        Me.Item.RemoveItem(item)
    End Sub

    Public Sub OnItemOperationStarted() Implements Wpf.INodeContainerOnItemOperations(Of UserBusinessItem).OnItemOperationStarted

    End Sub

    ''' <summary>
    ''' The dashboard is notified once per completed operation; the start hook does nothing.
    ''' </summary>
    Public Sub OnItemOperationCompleted() Implements Wpf.INodeContainerOnItemOperations(Of UserBusinessItem).OnItemOperationCompleted
        Me.Dashboard.OnUserBusinessItemsChanges()
    End Sub

    Protected Overrides Sub OnPreviewMouseMove(e As MouseEventArgs)
        ' A drag starts only when a helper is attached and it reports that the mouse event can
        ' begin one.
        If DragDropHelper IsNot Nothing AndAlso DragDropHelper.CanDoDragDrop(e) Then
            If Me.EstaCompartiendoSeleccion Then
                ' Selected nodes that are not Dropable are left out; this node's item is passed as
                ' the primary object alongside the list.
                Dim itemsDrop = Me.TreeView.SelectedItems(Of NodeReportBusinessItem).Where(Function(nodo) nodo.Dropable).ToList
                DragDropHelper.DoMultiDragDrop(DataFormats.Text, itemsDrop.Select(Function(n) n.TextoDrop).ToList,
                                          GetType(Common.ICommonBusinessItem), Me.Item.ActualBusinessItem(),
                                        itemsDrop.Select(Function(n) n.Item.ActualBusinessItem).ToList)
            Else
                DragDropHelper.DoDragDrop(DataFormats.Text, TextoDrop, GetType(Common.ICommonBusinessItem), Me.Item.ActualBusinessItem)
            End If
        End If
    End Sub

End Class
End Namespace
