' The root node for user business items. It lists the dashboard's top-level user items and builds
' a NodeReportBusinessItem child for each one, all sharing the dashboard and receiver. Its
' commands create a new item or folder at the root. Its INodeContainer members write adds, inserts
' and removals straight into the dashboard's user-item list, not into any item's children.
Imports DorsaVel.ExtensionesDeNodeReorganizable
Imports Sydadex.Sql.ExtensionesDeEnumerable
Imports DorsaVel.Paneles
Imports ValmeZo

Namespace BellaLin.View
''' <summary>
''' Representa un nodo que contiene todos los Business Items seleccionados y movidos a la zona de trabajo o al informe
''' </summary>
Public Class NodesReportBusinessItems
    Inherits Wpf.Nodo
    Implements Wpf.INodeContainer(Of UserBusinessItem)

    ReadOnly Dashboard As Common.Dashboard
    Friend ReadOnly NewBusinessItemCommand As New Wpf.Comando(Common.Language.Literals.NewBusinessItem, AddressOf NewBusinessItem)
    Friend ReadOnly NewFolderCommand As New Wpf.Comando(Common.Language.Literals.NewFolder, AddressOf NewFolder)

    Sub New(dashboard As Common.Dashboard, receptor As Wpf.Reports.IBusinessItemReceiver)
        Me.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/folder.png")
        Me.Dashboard = dashboard
        Me.Dropable = False
        Me.Texto = Common.Language.Literals.UserItems
        ' Child nodes take Me.Dashboard, which the constructor assigned just above.
        Me.ConstructorNodos = Function(bi) New NodeReportBusinessItem(CType(bi, UserBusinessItem), Me.Dashboard, receptor)

        ' The list is taken from the dashboard each time children are read, so the tree follows
        ' changes made through the dashboard.
        Me.ObtenedorHijos = Function() dashboard.UserBusinessItems

        Me.Comandos = {NewBusinessItemCommand, NewFolderCommand}
    End Sub

    ''' <summary>
    ''' The new item is dropped at the root only if the editor returns True.
    ''' </summary>
    Private Sub NewBusinessItem()
        Dim item = New UserBusinessItem
        If PanelUserBusinessItemProperties.EditUserBusinessItem(item, Dashboard) Then
            Me.DropItem(item)
        End If
    End Sub
    ''' <summary>
    ''' An empty or null folder name cancels creation.
    ''' </summary>
    Private Sub NewFolder()
        Dim item = New UserBusinessItem
        item.Name = PanelCampoTexto.AskText(ValmeZo.Language.Literals.FolderNameColon, ValmeZo.Language.Literals.Folder, "")
        If item.Name.IsNotNullOrEmpty Then
            Me.DropItem(item)
        End If
    End Sub

    Sub AddItemInModel(item As UserBusinessItem) Implements Wpf.INodeContainer(Of UserBusinessItem).AddItemInModel
        Dashboard.RemoveIfExistsUserBusinessItem(item)
        Dashboard.AddUserBusinessItem(item)
    End Sub

    ''' <summary>
    ''' indexItem is an existing root item that marks the insertion position.
    ''' </summary>
    Sub InsertItemInModel(item As UserBusinessItem, indexItem As UserBusinessItem) Implements Wpf.INodeContainer(Of UserBusinessItem).InsertItemInModel
        Dashboard.RemoveIfExistsUserBusinessItem(item)
        Dashboard.InsertUserBusinessItem(item, indexItem)
    End Sub

    Sub RemoveItemFromModel(item As UserBusinessItem) Implements Wpf.INodeContainer(Of UserBusinessItem).RemoveItemFromModel
        ' Removal uses the same dashboard call that runs before every add and insert.
        Dashboard.RemoveIfExistsUserBusinessItem(item)
    End Sub
End Class
End Namespace
