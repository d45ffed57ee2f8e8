Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel

Namespace Sydadex.Etl.View
''' <summary>
''' A table of a bulk job in the job's data model tree: the table commands, plus edit (the table's dialog against the
''' job's sources) and remove (from the job's tables, through the model node that holds them); it can be moved among them.
''' </summary>
Public Class NodeEditableTableModel
    Inherits NodeTableModelEtl
    Implements INodeReorganizable(Of ITableModel)

    Private ReadOnly Model As IDataModel

    Public Sub New(table As ITableModel, model As IDataModel, p As Proyecto)
        MyBase.New(table, p)
        Me.Model = model
        Dim editCommand As New Comando(Literals.Edit, Sub() Edit()) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/pencil.png")}
        Dim removeCommand As New Comando(Literals.Delete, Sub() Me.RemoveFromParent(Of ITableModel)()) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}
        Me.Comandos = {editCommand, removeCommand, Nothing}.Concat(Me.Comandos.EmptyIfNull)
        Me.ComandoDobleClick = editCommand
    End Sub

    Public ReadOnly Property Item As ITableModel Implements INodeReorganizable(Of ITableModel).Item
        Get
            Return Table
        End Get
    End Property

    Private Sub Edit()
        If TypeOf Table Is TableModel AndAlso TypeOf Model Is BulkAction AndAlso
           CType(Table, TableModel).ShowEditDialog(CType(Model, BulkAction), Project) Then
            Actualizar()
        End If
    End Sub

End Class
End Namespace
