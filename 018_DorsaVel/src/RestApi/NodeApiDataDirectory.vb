' A tree node for ApiData folders that lists the folder's Items as child nodes. Each child is
' built as another folder node when IsDirectory is set, or as a plain NodeApiData otherwise. Items
' are added, inserted and removed by building a new Items sequence and assigning it back to the
' model. Business items dropped on the node are turned into new ApiData by ChooseItem. The catalog
' passes down unchanged to every child node.
Imports ValmeZo.Language
Imports DralaZa

Namespace RestApi
Public Class NodeApiDataDirectory
Inherits NodeApiData
Implements INodeContainer(Of ApiData),
INodeContainerRejectChildren(Of ApiData),
INodeContainerCustomChooseItemOf(Of ApiData, Common.ICommonBusinessItem)

    Private ReadOnly NewDirectoryCommand As New Comando(Literals.NewFolder, Sub() NewDirectory(), Nothing)

    Public ReadOnly Property RejectChildrenByDefault As Boolean Implements INodeContainerRejectChildren(Of ApiData).RejectChildrenByDefault
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A node whose ApiData is not a directory refuses every child.
    ''' </summary>
    Public ReadOnly Property RejectChildrenInAnyCase As Boolean Implements INodeContainerRejectChildren(Of ApiData).RejectChildrenInAnyCase
        Get
            Return Not Item.IsDirectory
        End Get
    End Property

    Public Sub New(data As ApiData)
        ' Without a catalog, Nothing is passed to the panels and to every child node built below.
        Me.New(data, Nothing)
    End Sub
    Public Sub New(data As ApiData, cat As Common.ICommonCatalog)
        MyBase.New(data, cat)

        MostrarComoPadre = False
        AutoLeerHijos = True
        AutoExpandir = True

        ' The override already ran from the base constructor, before this class's field
        ' initializers set NewDirectoryCommand; running it again rebuilds Comandos with that
        ' command.
        RefreshView()

        ' Items is read each time children are fetched, so changes to the model show on the next
        ' read.
        ObtenedorHijos = Function() data.Items
        ConstructorNodos = Function(child As ApiData) As Nodo
                               If Not child.IsDirectory Then
                                   Return New NodeApiData(child, cat)
                               Else
                                   Return New NodeApiDataDirectory(child, cat)
                               End If
                           End Function
    End Sub

    Protected Overrides Sub RefreshView()
        MyBase.RefreshView()

        ' Kinds not listed here, including directories without a specific kind, fall back to the
        ' plain folder icon.
        If Item.DirectoryKind = DirectoryKind.Package Then
            Icono = Recursos.BitmapImage("/Resources/img/16x16/element.png")
        ElseIf Item.DirectoryKind = DirectoryKind.DirectoryOfFlows Then
            Icono = Recursos.BitmapImage("/Resources/img/16x16/book_green.png")
        ElseIf Item.DirectoryKind = DirectoryKind.SchemeUml Then
            Icono = Recursos.BitmapImage("/Resources/img/16x16/elements2.png")
        ElseIf Item.DirectoryKind = DirectoryKind.Text Then
            Icono = Recursos.BitmapImage("/Resources/img/16x16/document_plain.png")
        Else
            Icono = Recursos.BitmapImage("/Resources/img/16x16/folder.png")
        End If

        Comandos = {NewDirectoryCommand, EditCommand}
    End Sub

    Private Sub NewDirectory()
        ' A new folder starts as DirectoryKind.Text and is added only if the panel is accepted.
        Dim newItem As New ApiData With {.DirectoryKind = DirectoryKind.Text}


        If PanelApiDataDirectory.Show(newItem, Catalog) Then
            Me.AddNewChild(newItem)
        End If


    End Sub

    Protected Overrides Sub Edit()
        If PanelApiDataDirectory.Show(Item, Catalog) Then RefreshView()
    End Sub

    Public Sub AddItemInModel(item As ApiData) Implements INodeContainer(Of ApiData).AddItemInModel
        Me.Item.Items = Me.Item.Items.EmptyIfNull.Append(item)
    End Sub

    Public Sub InsertItemInModel(item As ApiData, indexItem As ApiData) Implements INodeContainer(Of ApiData).InsertItemInModel
        Dim lst = Me.Item.Items.EmptyIfNull.ToList
        ' IndexOf gives -1 when indexItem is absent, so the item goes first; with [A, B] and
        ' indexItem A, it is inserted at 1, giving [A, item, B].
        lst.Insert(lst.IndexOf(indexItem) + 1, item)
        Me.Item.Items = lst
    End Sub

    Public Sub RemoveItemFromModel(item As ApiData) Implements INodeContainer(Of ApiData).RemoveItemFromModel
        Me.Item.Items = Me.Item.Items.ExceptOne(item)
    End Sub

    Public Function ChooseItem(obj As Common.ICommonBusinessItem) As ApiData Implements INodeContainerCustomChooseItemOf(Of ApiData, Common.ICommonBusinessItem).ChooseItem
        ' Only Name and Definition are copied, into Name and Expression; other ApiData members
        ' keep their defaults.
        Return New ApiData With {.Name = obj.Name, .Expression = obj.Definition}
    End Function

End Class
End Namespace
