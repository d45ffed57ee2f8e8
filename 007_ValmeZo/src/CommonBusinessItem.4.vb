' Holds the settings of a business item in a catalog, such as its list-of-values behaviour,
' format, geography and map links, hyperlink, styling, aggregation and child items, nearly all as
' plain auto-properties. Documentation text is read and written through CommonCatalog(Me).
' Documentation status and tree navigation are worked out from the child Items and from Catalog.
Imports Sydadex.Sql
Imports System.Collections.Generic
<SerializationPriority(SerializationPriorities.Higher)>
Public Class CommonBusinessItem
    Implements ICommonBusinessItem, IInitialize
    Public Overridable Property Translations As List(Of ITranslation) Implements _
        ITranslatable.Translations
    Public Overridable Property LovEnabled As Boolean? Implements ICatalogItem.LovEnabled
    Public Property LovOrderBy As IExpression Implements ICatalogItem.LovOrderBy
    Public Overridable Property Name As String Implements ICommonBusinessItem.Name
    Public Property Format As IFormat Implements ICommonBusinessItem.Format
    Public Overridable Property Definition As IExpression Implements _
        ICommonBusinessItem.Definition
    Public Overridable Property Catalog As ICatalog Implements ICommonBusinessItem.Catalog
    Public Property IsGeographyDimension As Boolean Implements _
       ICommonBusinessItem.IsGeographyDimension
    ''' <summary>
    ''' Private, so GeographyType can be read or set only through an IBusinessItem reference, not on
    ''' the class itself.
    ''' </summary>
    Private Property GeographyType As GeographyType Implements _
        IBusinessItem.GeographyType

    Public Property GeographyLatitudeField As IExpression Implements ICommonBusinessItem.GeographyLatitudeField

    Public Property GeographyLongitudeField As IExpression Implements ICommonBusinessItem.GeographyLongitudeField
    Public Property MapPath As String Implements ICommonBusinessItem.MapPath

    Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute

    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute
    Public Property Guid As String Implements ICommonBusinessItem.Guid
    Public Property Description As String Implements ICommonBusinessItem.Description
    ''' <summary>
    ''' Starts as ObjectNature.Default until something assigns it.
    ''' </summary>
    Public Overridable Property ObjectNature As ObjectNature = ObjectNature.Default Implements ICommonBusinessItem.ObjectNature
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements IBusinessItem.Authorizations
    Public Overridable Property Items As IEnumerable(Of IBusinessItem) Implements IBusinessItem.Items
    Public Property LovPredicate As IExpression Implements IBusinessItem.LovPredicate
    ''' <summary>
    ''' List-of-values ordering starts as ascending.
    ''' </summary>
    Public Property LovOrderMode As OrderMode = OrderMode.Asc Implements IBusinessItem.LovOrderMode
    Public Property Hyperlink As IExpression Implements IBusinessItem.Hyperlink
    Public Property HyperlinkMode As HyperlinkMode Implements IBusinessItem.HyperlinkMode
    Public Property ConditionalFormatting As String Implements IBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements IBusinessItem.BackgroundColor
    Public Property AggregationFunction As AggregationTypes Implements IBusinessItem.AggregationFunction
    Public Property DataType As Type Implements IBusinessItem.DataType
    Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements IBusinessItem.OpenModalWindowOnCellDoubleClick
    Public Property FontProperties As IFontProperties Implements IBusinessItem.FontProperties
    Public Property UrlDocumentation As String Implements IUrlDocumentable.UrlDocumentation

    Public Property IdColumn As IExpression Implements IBusinessItem.IdColumn

    Public Property IdParentColumn As IExpression Implements IBusinessItem.IdParentColumn

    ''' <summary>
    ''' Does nothing here; derived classes can override it to run setup through IInitialize.
    ''' </summary>
    Public Overridable Sub Initialize() Implements IInitialize.Initialize
    End Sub
    ''' <summary>
    ''' Gives Nothing while Name is unset.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
    ''' <summary>
    ''' Private, so it can be called only through an IDocumentable reference; the text comes from
    ''' the item's catalog.
    ''' </summary>
    Private Function IDocumentable_ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return CommonCatalog(Me).ReadDocumentationOf(Me)
    End Function
    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        CommonCatalog(Me).WriteDocumentationFor(Me, text)
    End Sub
    ''' <summary>
    ''' An item counts as documented if it has its own documentation or if any IBusinessItem among
    ''' all its descendants does; for example, an undocumented item whose grandchild is documented
    ''' returns True.
    ''' </summary>
    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        If Not ExistsDocumentation(Me) Then
            ' DirectCast throws InvalidCastException for a descendant that is an IBusinessItem but
            ' not an ICommonBusinessItem.
            Return Me.AllDescendants(Of IBusinessItem).Any(Function(item) DirectCast(item, ICommonBusinessItem).IsDocumented)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Only children that also implement IDocumentableTreeItem appear in the documentation tree; if
    ''' Items is Nothing, OfType throws ArgumentNullException.
    ''' </summary>
    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        Return Items.OfType(Of IDocumentableTreeItem)
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        ' The parent is found through the catalog, so Catalog must be set before this is called.
        Return Catalog.FindParentOf(Of IBusinessItem)(Me)
    End Function
End Class
