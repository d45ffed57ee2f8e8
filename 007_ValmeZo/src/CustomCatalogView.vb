' Presents a catalog as a user-defined tree of BusinessItemView nodes. The tree can be built from
' scratch, or it can mirror every item of a catalog as a full-catalog view. Initialize binds every
' descendant to the catalog, and RemoveDeletedBusinessItems prunes nodes whose business item no
' longer exists.
Imports Sydadex.Sql
Imports ValmeZo.Language

Public Class CustomCatalogView
    Inherits CatalogViewBase
    Implements ICustomCatalogView, IContainer(Of BusinessItemView)

    Public Property Items As IEnumerable(Of BusinessItemView) Implements ICustomCatalogView.Items, IContainer(Of BusinessItemView).Items
    Public ReadOnly Property IsFullCatalogView As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal cat As ICommonCatalog)
        _IsFullCatalogView = True
        Name = Literals.FullCatalog
        Guid = cat.Guid
        ' An empty catalog leaves Items as Nothing rather than an empty list.
        Items = cat.Items.EmptyIfNull.
        Select(Function(item) New BusinessItemView(item)).
        ToList.NullIfEmpty
        ' This runs after Items is set, so every newly wrapped view gets its Catalog assigned.
        Initialize(cat)
    End Sub

    Public Overrides Sub Initialize(ByVal cat As ICommonCatalog)
        For Each item In Me.AllDescendants
            item.Catalog = cat
        Next
    End Sub

    Protected Overrides Function CreateBusinessItemsViews() As IEnumerable(Of BusinessItemView)
        Return Items
    End Function

    ''' <summary>
    ''' Items with no current business item are dropped from every container; a container left empty
    ''' holds Nothing.
    ''' </summary>
    Public Overrides Sub RemoveDeletedBusinessItems()
        For Each container In Me.AllContainerItems
            container.Items = container.Items.EmptyIfNull.
            Where(Function(i) i.BusinessItemNow IsNot Nothing).
            ToList.
            NullIfEmpty
        Next
    End Sub

End Class
