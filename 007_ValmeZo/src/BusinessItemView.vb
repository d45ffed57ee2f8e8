Imports Sydadex.Sql

''' <summary>
''' Lightweight tree snapshot of a catalog item. It keeps the Guid and Catalog so that the live
''' item can be fetched again later by identifier.
''' </summary>
Public Class BusinessItemView
    Implements IBusinessItemView
    Implements IAIBusinessItem
    Implements IContainer(Of BusinessItemView)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Conctructs a Single BusinessItemView with its descendents
    ''' </summary>
    ''' <param name="bi">the BusinessItem</param>
    Public Sub New(ByVal bi As ICommonBusinessItem)

        ' Includes every child, recursively to any depth. EmptyIfNull lets an item whose Items
        ' is Nothing yield no children instead of failing.
        Initialize(bi, bi.ActualBusinessItem.Items.EmptyIfNull.Select(Function(item) New BusinessItemView(item)))

    End Sub

    ''' <summary>
    ''' Constructs the list of BusinessItemView's with the descendents included in "wantedItems" argument
    ''' </summary>
    ''' <param name="bi">the BusinessItem</param>
    ''' <param name="wantedItems">The child items to be included</param>
    ''' <param name="excludedItems">The child items to be excluded</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal bi As ICommonBusinessItem, ByVal wantedItems As IEnumerable(Of ICommonBusinessItem), ByVal excludedItems As IEnumerable(Of String))

        ' A child is kept only when its Guid is not in excludedItems and it includes any of
        ' wantedItems. Both lists are passed unchanged to every level, so one excluded Guid
        ' drops that whole subtree.
        Initialize(bi, bi.ActualBusinessItem.Items.EmptyIfNull.Select(Function(item) DirectCast(item, ICommonBusinessItem)).Where(Function(item) Not excludedItems.Contains(item.Guid) AndAlso item.IncludesAnyItemOf(wantedItems)).Select(Function(item) New BusinessItemView(item, wantedItems, excludedItems)))

    End Sub

    ''' <summary>
    ''' Constructs the list of BusinessItemView's without the descendents included in "excludedItems" argument
    ''' </summary>
    ''' <param name="bi"></param>
    ''' <param name="excludedItems"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal bi As ICommonBusinessItem, ByVal excludedItems As IEnumerable(Of String))

        ' Excluded Guids are matched against each child, and the same list is passed down. An
        ' excluded child's descendants are never visited.
        Initialize(bi, bi.ActualBusinessItem.Items.EmptyIfNull.Select(Function(item) DirectCast(item, ICommonBusinessItem)).Where(Function(item) Not excludedItems.Contains(item.Guid)).Select(Function(item) New BusinessItemView(item, excludedItems)))

    End Sub

    Private Sub Initialize(ByVal bi As ICommonBusinessItem, childrenITems As IEnumerable(Of BusinessItemView))
        ItemGuid = bi.Guid
        Catalog = bi.Catalog

        _BusinessItem = bi

        ' ToList runs the lazy child query immediately, so the whole subtree is built during
        ' construction, not on first read.
        Items = childrenITems.ToList.NullIfEmpty()

    End Sub

    Public Property Catalog As ICommonCatalog Implements IBusinessItemView.Catalog

    Public Property ItemGuid As String Implements IBusinessItemView.ItemGuid

    Public Property Items As IEnumerable(Of BusinessItemView) Implements IBusinessItemView.Items, IContainer(Of BusinessItemView).Items

    Private _BusinessItem As ICommonBusinessItem

    ''' <summary>
    ''' Updated only when consulted
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BusinessItem As ICommonBusinessItem Implements IBusinessItemView.BusinessItem, IAIBusinessItem.BusinessItem
        Get
            ' The catalog is looked up only when no item is held yet and a Guid is known. A
            ' successful result is cached, so later catalog changes are not seen. A result of
            ' Nothing is not cached, and the lookup repeats on the next read.
            If (_BusinessItem Is Nothing And ItemGuid IsNot Nothing) Then
                _BusinessItem = BusinessItemNow()
            End If

            Return _BusinessItem

        End Get
    End Property

    ''' <summary>
    ''' This is the real-time Catalog BusinessItem associated with the View
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function BusinessItemNow() As ICommonBusinessItem
        ' Catalog must be set. Every call searches the catalog again, without caching.
        Return Catalog.GetBusinessItemOrFolderByGuid(ItemGuid)
    End Function

    Private ReadOnly Property Items_AIBI As IEnumerable(Of IAIBusinessItem) Implements IAIBusinessItem.Items
        Get
            Return If(Items IsNot Nothing, Items.Cast(Of IAIBusinessItem)(), Nothing)
        End Get
    End Property

End Class
