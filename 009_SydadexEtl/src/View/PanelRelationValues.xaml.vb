' Shows and edits the parent assignments of one foreign key's rows in a modal tree panel.
' UpdateData loads row descriptions for the child table and for the referenced table, which is the
' same set when the key points at its own table. It links them through SetDescriptionRelations and
' collects the rows that have no parent. The tree nodes read the panel's AllChildren and Parents
' fields lazily through their child getters, so a reload followed by Actualizar is enough to
' redraw. Drag-and-drop ends in ChangeRowParent, which saves the new parent through the data
' source and keeps RowsWithoutParents in step.
Imports System.Windows
Imports System.Windows.Markup
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Partial Public Class PanelRelationValues
    Inherits Wpf.Paneles.PanelBase

    Public ReadOnly Property ChildrenLabel As String

    Public ReadOnly Property ParentsLabel As String

    Public ReadOnly Property HierarchyRootNode As NodeRowDescriptionsRoot

    ''' <summary>
    ''' Holds child rows whose ParentRow was Nothing at the last reload. After that, ChangeRowParent
    ''' maintains it: it adds detached rows and removes rows that receive a parent.
    ''' </summary>
    Public Property RowsWithoutParents As ObjectModel.ObservableCollection(Of RowDescription)

    Private Sub New(fk As ForeignKey, ds As IDataSource)
        MyBase.New(ValmeZo.Language.Literals.RelationValues)
        InitializeComponent()
        ' Set only for a nullable key that is not self-relationed.
        _ShowChildrenList = fk.IsNullable AndAlso Not fk.IsSelfRelationed
        ForeignKey = fk
        DataSource = ds
        _ChildrenLabel = fk.Table.FullName & ":"
        _ParentsLabel = $"{fk.ReferencedTableName} - {fk.Table.FullName}:"
        AllChildren = ds.GetTableInfo(fk.Table, Nothing).RowDescriptions
        ' UpdateData must run before the root node is built, because the root's child getter reads
        ' panel.Parents.
        UpdateData()
        _HierarchyRootNode = New NodeRowDescriptionsRoot(Me)
        StartSize = New System.Windows.Size(550, 630)
        MostrarBtnAceptar = False
        MostrarBtnCancelar = False
        DataContext = New Clon(Me)
    End Sub

    ''' <summary>
    ''' Shadows hides the base panel's members of the same name, so the bindings reach these
    ''' commands.
    ''' </summary>
    Public Shadows ReadOnly Property UpdateCommand As New Wpf.Comando(Sub() Update())
    Public Shadows ReadOnly Property CloseCommand As New Wpf.Comando(Sub() Me.Close())


    Private Sub Update()
        UpdateData()
        ' The nodes' child getters read the fields again on each refresh, so they pick up the
        ' collections that UpdateData just replaced.
        HierarchyRootNode.Actualizar()
    End Sub

    Private Sub UpdateData()
        AllChildren = DataSource.GetTableInfo(ForeignKey.Table, Nothing).RowDescriptions
        If ForeignKey.IsSelfRelationed Then
            ' For a self-relation, parents and children are the same rows, and the tree becomes a
            ' single hierarchy of one table.
            Parents = AllChildren
        Else
            Parents = DataSource.GetTableInfo(ForeignKey.ReferencedTableName.ToIdentifier, Nothing).RowDescriptions
        End If
        ' The ParentRow filter below depends on the links made here, so the two steps cannot be
        ' swapped.
        ForeignKey.SetDescriptionRelations(Parents, AllChildren)
        ' A new collection is built on each reload instead of clearing the old one.
        RowsWithoutParents = New ObjectModel.ObservableCollection(Of RowDescription)(AllChildren.Where(Function(child) child.ParentRow Is Nothing))
    End Sub

    Private Sub OnDropToRoot(sender As Object, e As DragEventArgs)
        ' Only nodes that implement INodeReorganizable carry a row, so folders for parent rows and
        ' other dragged objects are ignored here.
        If Not DragDropHelper.DraggingObject Is Nothing AndAlso TypeOf DragDropHelper.DraggingObject Is Wpf.INodeReorganizable(Of RowDescription) Then
            Dim row = CType(DragDropHelper.DraggingObject, Wpf.INodeReorganizable(Of RowDescription)).Item
            DropToRoot(row)
        End If
    End Sub

    Private Sub DropToRoot(row As RowDescription)
        ' Rows from outside the child table are skipped, and so are rows already at root. This
        ' avoids a pointless update and a duplicate entry in RowsWithoutParents.
        If Not AllChildren.Contains(row) OrElse RowsWithoutParents.Contains(row) Then Exit Sub
        Try
            ' If the update throws, the error is shown and the tree is not refreshed.
            ChangeRowParent(row, Nothing)
            HierarchyRootNode.Actualizar()
        Catch ex As Exception
            UserInteraction.Box(ex)
        End Try
    End Sub

    Public Sub ChangeRowParent(row As RowDescription, newParent As RowDescription)
        ' The change is saved first. If UpdateParent throws, RowsWithoutParents is left as it was.
        row.UpdateParent(DataSource, newParent, ForeignKey)
        If newParent Is Nothing Then
            ' Nothing means the row goes to the root. It is inserted keyed by its Description
            ' rather than appended.
            RowsWithoutParents.InsertOrdered(row, Function(r) r.Description)
        ElseIf RowsWithoutParents.Contains(row) Then
            RowsWithoutParents.Remove(row)
        End If
    End Sub

    Public Class NodeRowDescriptionsRoot
        Inherits Wpf.Nodo
        Implements Wpf.INodeContainer(Of RowDescription), Wpf.INodeContainerRejectChildren(Of RowDescription)

        Public Sub New(panel As PanelRelationValues)
            MyBase.New
            MostrarComoPadre = False
            OwnerPanel = panel
            ' The root lists only parent-side rows that have no ParentRow. In the self-relation
            ' case these are the top-level rows of the hierarchy.
            ObtenedorHijos = Function() panel.Parents.Where(Function(row) row.ParentRow Is Nothing)
            ' Only a self-relation accepts drops on the root and uses draggable hierarchical
            ' nodes. Otherwise the root refuses children outright and shows parents as folders.
            If panel.ForeignKey.IsSelfRelationed Then
                AllowDrop = True
                ConstructorNodos = Function(g) New NodeHierarchicalRowDescription(g, panel)
            Else
                _RejectChildrenInAnyCase = True
                ConstructorNodos = Function(g) New NodeParentRowDescription(g, panel)
            End If
            AutoExpandir = True
            AutoLeerHijos = True
        End Sub

        ''' <summary>
        ''' RejectChildrenByDefault is never assigned, so it stays False.
        ''' </summary>
        Public ReadOnly Property RejectChildrenByDefault As Boolean Implements Wpf.INodeContainerRejectChildren(Of RowDescription).RejectChildrenByDefault

        Public ReadOnly Property RejectChildrenInAnyCase As Boolean Implements Wpf.INodeContainerRejectChildren(Of RowDescription).RejectChildrenInAnyCase

        Private ReadOnly OwnerPanel As PanelRelationValues

        ''' <summary>
        ''' Anything dropped on the root is detached from its parent.
        ''' </summary>
        Public Sub AddItemInModel(item As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).AddItemInModel
            OwnerPanel.ChangeRowParent(item, Nothing)
        End Sub

        ''' <summary>
        ''' indexItem is ignored, so the drop position has no effect on the order.
        ''' </summary>
        Public Sub InsertItemInModel(item As RowDescription, indexItem As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).InsertItemInModel
            OwnerPanel.ChangeRowParent(item, Nothing)
        End Sub

        ''' <summary>
        ''' Does nothing. The receiving container sets the new parent by calling ChangeRowParent.
        ''' </summary>
        Public Sub RemoveItemFromModel(item As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).RemoveItemFromModel

        End Sub

    End Class

    Public Class NodeParentRowDescription
        Inherits Wpf.Nodo
        Implements Wpf.INodeContainer(Of RowDescription)

        Public Sub New(row As RowDescription, panel As PanelRelationValues)
            MyBase.New
            CurrentRow = row
            OwnerPanel = panel
            Texto = row.Description
            ' A parent's children are the parent-side rows below it followed by the child rows
            ' that point at it, matched by reference on ParentRow.
            ObtenedorHijos = Function() panel.Parents.Where(Function(p) p.ParentRow Is row).Concat(panel.AllChildren.Where(Function(child) child.ParentRow Is row))
            ' Membership in Parents decides whether a child becomes another folder or a draggable
            ' leaf.
            ConstructorNodos = Function(child) If(panel.Parents.Contains(child), New NodeParentRowDescription(child, panel), CType(New NodeRowDescription(child, panel), Wpf.Nodo))
            Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/folder.png")
            AutoExpandir = False
            AutoLeerHijos = True
        End Sub

        Private ReadOnly OwnerPanel As PanelRelationValues
        Private ReadOnly CurrentRow As RowDescription

        Public Sub AddItemInModel(item As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).AddItemInModel
            ' Dropping a row on a parent folder makes that parent's row the new parent, whatever
            ' the drop index.
            OwnerPanel.ChangeRowParent(item, CurrentRow)
        End Sub

        Public Sub InsertItemInModel(item As RowDescription, indexItem As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).InsertItemInModel
            OwnerPanel.ChangeRowParent(item, CurrentRow)
        End Sub

        Public Sub RemoveItemFromModel(item As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).RemoveItemFromModel

        End Sub

    End Class

    Public Class NodeRowDescription
        Inherits Wpf.Nodo
        Implements Wpf.INodeReorganizable(Of RowDescription)

        Private _Row As RowDescription

        ''' <summary>
        ''' Exposes the row so that OnDropToRoot and the drop targets can reassign it.
        ''' </summary>
        Public ReadOnly Property Item As RowDescription Implements Wpf.INodeReorganizable(Of RowDescription).Item
            Get
                Return _Row
            End Get
        End Property

        Public Sub New(row As RowDescription, panel As PanelRelationValues)
            MyBase.New
            _Row = row
            Texto = row.Description
            Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/element.png")
        End Sub

    End Class

    Public Class NodeHierarchicalRowDescription
        Inherits Wpf.Nodo
        Implements Wpf.INodeContainer(Of RowDescription)
        Implements Wpf.INodeReorganizable(Of RowDescription)

        Private _Row As RowDescription

        Private ReadOnly OwnerPanel As PanelRelationValues

        Public ReadOnly Property Item As RowDescription Implements Wpf.INodeReorganizable(Of RowDescription).Item
            Get
                Return _Row
            End Get
        End Property

        Public Sub New(row As RowDescription, panel As PanelRelationValues)
            MyBase.New
            _Row = row
            OwnerPanel = panel
            Texto = row.Description
            ' Children are taken from AllChildren by ParentRow reference, and each one builds the
            ' same kind of node. The hierarchy therefore nests to any depth the data has.
            ObtenedorHijos = Function() panel.AllChildren.Where(Function(child) child.ParentRow Is row)
            ConstructorNodos = Function(child) New NodeHierarchicalRowDescription(child, panel)
            Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/element.png")
            AutoExpandir = False
            AutoLeerHijos = True
        End Sub

        Public Sub AddItemInModel(newChild As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).AddItemInModel
            ' The dropped row becomes a child of this node's row.
            OwnerPanel.ChangeRowParent(newChild, Item)
        End Sub

        Public Sub InsertItemInModel(newChild As RowDescription, indexItem As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).InsertItemInModel
            OwnerPanel.ChangeRowParent(newChild, Item)
        End Sub

        Public Sub RemoveItemFromModel(oldChild As RowDescription) Implements Wpf.INodeContainer(Of RowDescription).RemoveItemFromModel

        End Sub

    End Class

    ''' <summary>
    ''' Shared by the panel and every node's child getter. UpdateData replaces both fields, and the
    ''' tree reads them lazily.
    ''' </summary>
    Public AllChildren As IEnumerable(Of RowDescription)
    Public Parents As IEnumerable(Of RowDescription)
    Public ReadOnly ForeignKey As ForeignKey
    Public ReadOnly DataSource As IDataSource

    Public ReadOnly Property ShowChildrenList As Boolean

    ''' <summary>
    ''' The constructor is private, so this is the only way to open the panel.
    ''' </summary>
    Public Overloads Shared Sub ShowDialog(fk As ForeignKey, ds As IDataSource)
        Call New PanelRelationValues(fk, ds).ShowDialog()
    End Sub

End Class
End Namespace
