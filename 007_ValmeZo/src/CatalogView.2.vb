' Builds a browsable view of catalog items in one of four shapes, chosen by the constructor: an
' empty custom view, a whole catalog, the items that fit a table, or a single folder. Each
' constructor records its shape in Type, and RemoveDeletedBusinessItems checks it. AIItems exposes
' the same Items to the AI interface.
Imports Sydadex.Sql

Partial Public Class CatalogView
    Implements ICatalogView
    Implements IAICatalog
    Implements IContainer(Of BusinessItemView)

    Public ReadOnly Property Type As CatalogViewType
    Public Property Name As String Implements IAICatalog.Name
    Public Property Items As IEnumerable(Of BusinessItemView) Implements IContainer(Of BusinessItemView).Items
    ''' <summary>The table of a Table view.</summary>
    Public ReadOnly Property Table As ICommonTable
    ''' <summary>The folder of a Folder view.</summary>
    Public ReadOnly Property BusinessItem As ICommonBusinessItem
    ''' <summary>
    ''' With no arguments the shape is View, the only one that RemoveDeletedBusinessItems accepts.
    ''' Items stays Nothing until the caller sets it.
    ''' </summary>
    Public Sub New()
        Me.Guid = Sydadex.Sql.Maths.CreateGuid(8)
        _Type = CatalogViewType.View
    End Sub

    Public Sub New(cat As ICommonCatalog)
        Me.Guid = Sydadex.Sql.Maths.CreateGuid(8)
        Me.Name = cat.Name
        Me.Items = DirectCast(cat, ICatalog).Items.EmptyIfNull.Select(Function(item) New BusinessItemView(DirectCast(item, ICommonBusinessItem))).ToList.NullIfEmpty
        ' Replaces the Guid generated just above, so a full-catalog view carries the catalog's own
        ' identifier.
        Me.Guid = cat.Guid
        _Type = CatalogViewType.FullCatalog
    End Sub

    Public Sub New(table As ICommonTable)
        Me.Guid = Sydadex.Sql.Maths.CreateGuid(8)
        Me.Table = table
        _Type = CatalogViewType.Table
        Me.Name = table.ViewName
        ' Collects every business item in the catalog that is compatible with the table, at any
        ' depth. The list is built once and reused for each item below.
        Dim from = table.Catalog.AllBusinessItems.Select(Function(bi) DirectCast(bi, ICommonBusinessItem)).Where(Function(bi) bi.IsCompatibleWith(table)).ToList
        ' Keeps only the top-level items that include at least one compatible item, and passes the
        ' compatible set into each view. This constructor does not call NullIfEmpty, so Items can
        ' be an empty list here.
        Me.Items = table.Catalog.Items.Select(Function(item) DirectCast(item, ICommonBusinessItem)).Where(Function(item) CBool(item.IncludesAnyItemOf(from))).Select(Function(item) New BusinessItemView(item, from)).ToList
    End Sub

    Public Sub New(bi As ICommonBusinessItem)
        Me.Guid = Sydadex.Sql.Maths.CreateGuid(8)
        Me.BusinessItem = bi
        Me.Name = bi.Name
        _Type = CatalogViewType.Folder
        Me.Items = bi.Items.EmptyIfNull.Select(Function(item) New BusinessItemView(DirectCast(item, ICommonBusinessItem))).ToList.NullIfEmpty
    End Sub

    Private ReadOnly Property AIItems As IEnumerable(Of IAIBusinessItem) Implements IAICatalog.Items
        Get
            ' Items can be Nothing, so the check avoids calling Cast on it. Cast is lazy, so an
            ' element that is not an IAIBusinessItem fails only when the sequence is enumerated.
            Return If(Me.Items IsNot Nothing, Me.Items.Cast(Of IAIBusinessItem), Nothing)
        End Get
    End Property

    Public Property Guid As String Implements IAICatalog.Guid

    ''' <summary>
    ''' As CustomCatalogView does: every item view of the tree gets the catalog.
    ''' </summary>
    Public Sub Initialize(cat As ICommonCatalog) Implements ICatalogView.Initialize
        ' Sets Catalog on every descendant of the tree, not only on the direct Items.
        For Each item In Me.AllDescendants
            item.Catalog = cat
        Next
    End Sub

    Public Sub RemoveDeletedBusinessItems() Implements ICatalogView.RemoveDeletedBusinessItems
        ' Views built from a catalog, a table or a folder fail this check.
        NotExpectedException.Assert(Me.Type = ValmeZo.CatalogViewType.View, "Problema imprevisto.")
        For Each box In Me.AllContainerItems
            ' Keeps only the items whose BusinessItemNow is not Nothing. For example, a box with
            ' three items where one item is deleted keeps two.
            box.Items = box.Items.EmptyIfNull.Where(Function(i) i.BusinessItemNow() IsNot Nothing).ToList.NullIfEmpty
        Next
    End Sub

End Class
