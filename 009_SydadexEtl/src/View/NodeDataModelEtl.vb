' Shows a data model as a tree node whose table children and commands depend on the model. The
' commands are computed by the model itself for the project and this node, and they are recomputed
' on every refresh. Only a BulkAction model has its table list edited through this node: its
' tables get editable child nodes, and the add, insert and remove calls rewrite its Tables list.
' For other models those calls do nothing.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class NodeDataModelEtl
    Inherits DorsaVel.NodeDataModel
    Implements INodeContainer(Of ITableModel)

    Protected ReadOnly Project As Proyecto

    Public Sub New(model As IDataModel, p As Proyecto)
        MyBase.New(model)
        Me.Project = p
        Me.Comandos = model.Commands(p, Me)
        ' Only BulkAction children get editable table nodes, which also receive the owning model.
        If TypeOf model Is BulkAction Then
            Me.ConstructorNodos = Function(o) New NodeEditableTableModel(o, model, p)
        Else
            Me.ConstructorNodos = Function(o) New NodeTableModelEtl(o, p)
        End If
    End Sub

    Public Sub AddItemInModel(item As ITableModel) Implements INodeContainer(Of ITableModel).AddItemInModel
        If TypeOf DataModel Is BulkAction Then
            ' The Tables list is replaced with a new list rather than changed in place. A null
            ' list is treated as empty.
            DataModel.Cast(Of BulkAction).Tables = DataModel.Cast(Of BulkAction).Tables.EmptyIfNull.ConcatOne(item).ToList
        End If
    End Sub

    Public Sub InsertItemInModel(item As ITableModel, indexItem As ITableModel) Implements INodeContainer(Of ITableModel).InsertItemInModel
        If TypeOf DataModel Is BulkAction Then
            Dim lista = DataModel.Cast(Of BulkAction).Tables.EmptyIfNull.ToList
            ' The item goes right after indexItem. For example, inserting X after B in [A,B,C]
            ' uses index 1+1=2 and gives [A,B,X,C]. If indexItem is absent, IndexOf returns -1, so
            ' the item goes first.
            lista.Insert(lista.IndexOf(indexItem) + 1, item)
            DataModel.Cast(Of BulkAction).Tables = lista
        End If
    End Sub

    Public Sub RemoveItemFromModel(item As ITableModel) Implements INodeContainer(Of ITableModel).RemoveItemFromModel
        If TypeOf DataModel Is BulkAction Then DataModel.Cast(Of BulkAction).Tables = DataModel.Cast(Of BulkAction).Tables.ExceptOne(item).ToList
    End Sub

    Public Overrides Sub Actualizar()
        ' Commands are rebuilt from the model's current state, and popup items are cleared before
        ' the base refresh runs.
        Me.Comandos = Me.DataModel.Commands(Me.Project, Me)
        Me.PopupItems = Nothing
        MyBase.Actualizar()
    End Sub

End Class
End Namespace
