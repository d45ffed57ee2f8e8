' Holds a business item's settings as plain properties and exposes its documentation through the
' item's catalog. Documentation is read and written through CommonCatalog(). IsDocumented walks
' the descendant items. DocumentationItems and DocumentationParent present the item as a
' documentation tree node built from Items and Catalog, so both need to be set before those
' members are used.
Imports Sydadex.Sql
<SerializationPriority(SerializationPriorities.Low)>
Public Class CommonBusinessItem
    Implements ICommonBusinessItem
    Implements IInitialize

    Public Overridable Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations
    Public Overridable Property LovEnabled As Boolean? Implements ICommonBusinessItem.LovEnabled

    Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy
    Public Overridable Property Name As String Implements ICommonBusinessItem.Name
    Public Property Format As IFormat Implements ICommonBusinessItem.Format
    Public Overridable Property Definition As IExpression Implements ICommonBusinessItem.Definition
    Public Overridable Property Catalog As ICatalog Implements ICommonBusinessItem.Catalog

    Public Property IsGeographyDimension As Boolean Implements ICommonBusinessItem.IsGeographyDimension
    ''' <summary>
    ''' Private, so it can be reached only through the IBusinessItem interface, not through a
    ''' CommonBusinessItem reference.
    ''' </summary>
    Private Property GeographyType As GeographyType Implements IBusinessItem.GeographyType
    Public Property GeographyLatitudeField As IExpression Implements ICommonBusinessItem.GeographyLatitudeField
    Public Property GeographyLongitudeField As IExpression Implements ICommonBusinessItem.GeographyLongitudeField
    ''' <summary>
    ''' One stored value serves both interfaces' MapPath members.
    ''' </summary>
    Public Property MapPath As String Implements ICommonBusinessItem.MapPath, IBusinessItem.MapPath
    Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute
    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute
    Public Property Guid As String Implements ICommonBusinessItem.Guid
    Public Property Description As String Implements ICommonBusinessItem.Description

    ''' <summary>
    ''' Global.ValmeZo qualifies the enum type because, inside this class, the bare name
    ''' ObjectNature refers to this property; new instances start at ObjectNature.Default.
    ''' </summary>
    Public Overridable Property ObjectNature As ObjectNature = Global.ValmeZo.ObjectNature.Default Implements ICommonBusinessItem.ObjectNature
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonBusinessItem.Authorizations

    Public Overridable Property Items As IEnumerable(Of IBusinessItem) Implements ICommonBusinessItem.Items

    ''' <summary>
    ''' It is not mapped to any interface member, so only code holding the concrete class can read
    ''' or set it.
    ''' </summary>
    Public Property LovPredicate As IExpression
    Public Property LovOrderMode As OrderMode = OrderMode.Asc Implements ICommonBusinessItem.LovOrderMode
    Public Property Hyperlink As IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode

    Public Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor


    Public Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
    Public Property DataType As Type Implements ICommonBusinessItem.DataType

    Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick
    Public Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties
    Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation
    Public Property IdColumn As IExpression Implements ICommonBusinessItem.IdColumn
    Public Property IdParentColumn As IExpression Implements ICommonBusinessItem.IdParentColumn
    ''' <summary>
    ''' Does nothing here; it is overridable so subclasses can run their own setup.
    ''' </summary>
    Public Overridable Sub Initialize() Implements IInitialize.Initialize
    End Sub

    ''' <summary>
    ''' Returns Name, which is Nothing until Name is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Callers reach this private implementation only through IDocumentable; the catalog from
    ''' CommonCatalog() looks up the text for this item.
    ''' </summary>
    Private Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Me.CommonCatalog().ReadDocumentationOf(Me)
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Me.CommonCatalog().WriteDocumentationFor(Me, text)
    End Sub

    ''' <summary>
    ''' True when this item has its own documentation. Otherwise each descendant business item runs
    ''' the same test, so a single documented item anywhere below makes the whole branch report
    ''' True, and Any stops at the first one found.
    ''' </summary>
    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        Return If(Me.ExistsDocumentation(),
               True,
               Me.AllDescendants(Of IBusinessItem)().Any(Function(item As ICommonBusinessItem) CType(item, IDocumentable).IsDocumented()))
    End Function
    ''' <summary>
    ''' Tree children are the Items that implement IDocumentableTreeItem, and others are skipped;
    ''' Items must not be Nothing here, because OfType throws on a null source.
    ''' </summary>
    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.Items
        Return Items.OfType(Of IDocumentableTreeItem)()
    End Function
    ''' <summary>
    ''' Finds the container holding this item by searching its Catalog.
    ''' </summary>
    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.Parent
        Return FindParentOf(Me.Catalog, Me)
    End Function
End Class
