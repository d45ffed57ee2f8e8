' Defines catalog views that pick which business items of an ICommonCatalog are exposed, as
' BusinessItemView objects, through IAICatalog. CatalogViewBase holds the views built by the
' subclass's CreateBusinessItemsViews. Each setter of a selection list calls ForgetItems, which
' drops the stored views so they are produced again. DirectoriesCatalogView selects items by guid,
' and SnowflakeCatalogView selects them by table alias. The catalog must be set through
' Initialize, or the constructor that takes one, before views are built or deleted items are
' removed.
Imports Sydadex.Sql

''' <summary>
''' Pairs a value with the local time it was wrapped, taken from Date.Now at construction.
''' </summary>
Public Class CacheItem(Of T)
    Public Property Value As T
    Public Property Time As Date

    Public Sub New(item As T)
        Value = item
        Time = Date.Now
    End Sub
End Class

Partial Public MustInherit Class CatalogViewBase
    Implements ICatalogView, IAICatalog

    Public Property Name As String Implements IAICatalog.Name

    ''' <summary>
    ''' Each instance gets a fresh value from Maths.CreateGuid unless one is assigned.
    ''' </summary>
    Public Property [Guid] As String = Maths.CreateGuid(8) Implements IAICatalog.Guid

    Private _BusinessItemsViews As IEnumerable(Of BusinessItemView)

    Public ReadOnly Property BusinessItemsViews As IEnumerable(Of BusinessItemView)
        Get
            Return _BusinessItemsViews.SetIfNull(Function() CreateBusinessItemsViews)
        End Get
    End Property

    Private ReadOnly Property IAICatalog_Items As IEnumerable(Of IAIBusinessItem) Implements IAICatalog.Items
        Get
            ' When no views were built, this returns Nothing rather than an empty sequence.
            Return If(BusinessItemsViews IsNot Nothing, BusinessItemsViews.Cast(Of IAIBusinessItem), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' True only for a CustomCatalogView whose IsFullCatalogView is False. Both this and
    ''' IsFullCatalogView return False for any other subclass.
    ''' </summary>
    Public Function IsFullCustomizableCatalogView() As Boolean
        Return TypeOf Me Is CustomCatalogView AndAlso Not DirectCast(Me, CustomCatalogView).IsFullCatalogView
    End Function

    Public Function IsFullCatalogView() As Boolean
        Return TypeOf Me Is CustomCatalogView AndAlso DirectCast(Me, CustomCatalogView).IsFullCatalogView
    End Function

    Public Sub ForgetItems()
        _BusinessItemsViews = Nothing
    End Sub

    Public MustOverride Sub Initialize(cat As ICommonCatalog) Implements ICatalogView.Initialize

    Public MustOverride Sub RemoveDeletedBusinessItems() Implements ICatalogView.RemoveDeletedBusinessItems

    Protected MustOverride Function CreateBusinessItemsViews() As IEnumerable(Of BusinessItemView)
End Class

Public Class DirectoriesCatalogView
    Inherits CatalogViewBase
    Implements IDirectoriesCatalogView

    Private _Items As IEnumerable(Of String)
    Private _ExcludedGuids As IEnumerable(Of String)

    Public Property Items As IEnumerable(Of String) Implements IDirectoriesCatalogView.Items
        Get
            Return _Items
        End Get
        Set(value As IEnumerable(Of String))
            _Items = value
            ForgetItems()
        End Set
    End Property

    Public Property ExcludedGuids As IEnumerable(Of String) Implements IDirectoriesCatalogView.ExcludedGuids
        Get
            Return _ExcludedGuids
        End Get
        Set(value As IEnumerable(Of String))
            _ExcludedGuids = value
            ForgetItems()
        End Set
    End Property

    Private Catalog As ICommonCatalog

    Public ReadOnly Property BusinessItems As IEnumerable(Of ICommonBusinessItem)
        Get
            ' The lookups are lazy and run again on every enumeration, and Catalog must already be
            ' set.
            Return Items.EmptyIfNull.Select(Function(itemGuid) Catalog.GetBusinessItemOrFolderByGuid(itemGuid))
        End Get
    End Property

    ''' <summary>
    ''' Leaves Catalog unset, so Initialize must be called before BusinessItems, the views or
    ''' RemoveDeletedBusinessItems are used.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(cat As ICommonCatalog)
        Initialize(cat)
    End Sub

    Public Overrides Sub Initialize(cat As ICommonCatalog)
        Catalog = cat
    End Sub

    ''' <summary>
    ''' Keeps only guids the catalog still resolves, and assigns through the properties so the
    ''' stored views are forgotten. An emptied ExcludedGuids becomes Nothing through NullIfEmpty,
    ''' while an emptied Items stays an empty list.
    ''' </summary>
    Public Overrides Sub RemoveDeletedBusinessItems()
        ExcludedGuids = ExcludedGuids.EmptyIfNull _
                                     .Where(Function(itemGuid) Catalog.GetBusinessItemOrFolderByGuid(itemGuid) IsNot Nothing) _
                                     .ToList _
                                     .NullIfEmpty

        Items = Items.EmptyIfNull _
                     .Where(Function(itemGuid) Catalog.GetBusinessItemOrFolderByGuid(itemGuid) IsNot Nothing) _
                     .ToList
    End Sub

    Protected Overrides Function CreateBusinessItemsViews() As IEnumerable(Of BusinessItemView)
        Dim businessItemList As IEnumerable(Of ICommonBusinessItem) = BusinessItems.ToList, excluded = ExcludedGuids.EmptyIfNull

        ' A single selected entry is opened, and its children minus excluded guids become the top
        ' level. With Items = {A} the views are A's children; with {A, B} they are A and B
        ' themselves, and excluded is only passed on to each BusinessItemView.
        If businessItemList.Count = 1 Then businessItemList = businessItemList.Single.Items.Cast(Of ICommonBusinessItem).Where(Function(item) Not excluded.Contains(item.Guid))

        Return businessItemList.Select(Function(item) New BusinessItemView(item, excluded)).ToList
    End Function
End Class

Public Class SnowflakeCatalogView
    Inherits CatalogViewBase
    Implements ISnowflakeCatalogView

    Private _Tables As IEnumerable(Of String)
    Private _ExcludedGuids As IEnumerable(Of String)

    Public Property Tables As IEnumerable(Of String) Implements ISnowflakeCatalogView.Tables
        Get
            Return _Tables
        End Get
        Set(value As IEnumerable(Of String))
            _Tables = value
            ForgetItems()
        End Set
    End Property

    Public Property ExcludedGuids As IEnumerable(Of String) Implements ISnowflakeCatalogView.ExcludedGuids
        Get
            Return _ExcludedGuids
        End Get
        Set(value As IEnumerable(Of String))
            _ExcludedGuids = value
            ForgetItems()
        End Set
    End Property

    Private Catalog As ICommonCatalog

    Public ReadOnly Property CatalogTables As IEnumerable(Of ITable)
        Get
            ' Without a catalog this yields an empty array. Aliases that FindTableByAlias cannot
            ' resolve are dropped by SkipNulls.
            Return If(Catalog IsNot Nothing, Tables.EmptyIfNull.Select(Function(tableAlias) Catalog.FindTableByAlias(tableAlias)).SkipNulls, New ITable() {})
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Sub New(cat As ICommonCatalog)
        Initialize(cat)
    End Sub

    Public Overrides Sub Initialize(cat As ICommonCatalog)
        Catalog = cat
    End Sub

    Public Overrides Sub RemoveDeletedBusinessItems()
        ExcludedGuids = ExcludedGuids.EmptyIfNull _
                                     .Where(Function(itemGuid) Catalog.GetBusinessItemOrFolderByGuid(itemGuid) IsNot Nothing) _
                                     .ToList.NullIfEmpty

        ' Rebuilding Tables from CatalogTables removes aliases the catalog no longer finds, and
        ' the setter forgets the stored views.
        Tables = CatalogTables.Select(Function(table) table.TableAlias).ToList
    End Sub

    Protected Overrides Function CreateBusinessItemsViews() As IEnumerable(Of BusinessItemView)
        Dim includedItems As New List(Of ICommonBusinessItem), excluded = ExcludedGuids.EmptyIfNull

        ' Collects business items that are compatible with at least one selected table and not
        ' excluded. The Contains check keeps an item compatible with several tables from being
        ' added twice.
        For Each t In CatalogTables
            includedItems.AddRange(Catalog.AllBusinessItems.Select(Function(bi) DirectCast(bi, ICommonBusinessItem)) _
                                                           .Where(Function(bi) Not includedItems.Contains(bi) AndAlso
                                                                               Not excluded.Contains(bi.Guid) AndAlso
                                                                               bi.IsCompatibleWith(t)))
        Next

        ' Only top-level catalog items that are not excluded and include at least one collected
        ' item become views. Each view receives the collected list and the exclusions.
        Return Catalog.Items.Select(Function(item) DirectCast(item, ICommonBusinessItem)).
                             Where(Function(item) Not excluded.Contains(item.Guid) AndAlso item.IncludesAnyItemOf(includedItems)).
                             Select(Function(item) New BusinessItemView(item, includedItems, excluded)).ToList
    End Function
End Class
