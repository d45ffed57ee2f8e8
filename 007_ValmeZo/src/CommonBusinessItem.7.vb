' Holds the editable definition of a business item as auto-properties for name, expression,
' catalog, list-of-values, geography, formatting and hyperlink settings, several of them
' Overridable. The documentation members store no text themselves. Reading and writing go to the
' catalog returned by CommonCatalog(), and IsDocumented checks the item and then its descendants.
' DocumentationItems and DocumentationParent walk the tree through Items and Catalog, and
' Initialize is an empty hook for derived classes.
Imports Sydadex.Sql

<SerializationPriority([SerializationPriorities].BusinessItem)> Public Class CommonBusinessItem
    Implements ICommonBusinessItem, IInitialize

    Public Overridable Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations

    Public Overridable Property LovEnabled As Boolean? Implements ICommonBusinessItem.LovEnabled

    Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy

    Public Overridable Property Name As String Implements INamed.Name

    Public Property Format As IFormat Implements IFormattedInput.Format

    Public Overridable Property Definition As IExpression Implements IBusinessItem.Definition

    Public Overridable Property Catalog As ICatalog Implements IBusinessItem.Catalog

    Public Property IsGeographyDimension As Boolean Implements IBusinessItem.IsGeographyDimension

    ''' <summary>
    ''' Declared Private yet implementing IBusinessItem.GeographyType, so it can be read or set only
    ''' through an IBusinessItem reference, not on a CommonBusinessItem variable.
    ''' </summary>
    Private Property GeographyType As GeographyType Implements IBusinessItem.GeographyType

    Public Property GeographyLatitudeField As IExpression Implements IBusinessItem.GeographyLatitudeField

    Public Property GeographyLongitudeField As IExpression Implements IBusinessItem.GeographyLongitudeField

    Public Property MapPath As String Implements IBusinessItem.MapPath

    Public Property MapAttribute As String Implements IBusinessItem.MapAttribute

    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements IBusinessItem.GeographyIdFieldLinkToMapAttribute

    Public Property Guid As String Implements IBusinessItem.Guid

    Public Property Description As String Implements ICommonBusinessItem.Description

    Public Overridable Property ObjectNature As ObjectNature = ObjectNature.Default Implements ICommonBusinessItem.ObjectNature

    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements IAuthorizable.Authorizations

    Public Overridable Property Items As IEnumerable(Of IBusinessItem) Implements IBusinessItemContainer.Items

    Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate

    Public Property LovOrderMode As OrderMode = OrderMode.Asc Implements ICommonBusinessItem.LovOrderMode

    Public Property Hyperlink As IExpression Implements IBusinessItem.Hyperlink

    Public Property HyperlinkMode As HyperlinkMode Implements IBusinessItem.HyperlinkMode

    Public Property ConditionalFormatting As String Implements IBusinessItem.ConditionalFormatting

    Public Property BackgroundColor As NamedColor Implements IBusinessItem.BackgroundColor

    Public Property AggregationFunction As AggregationTypes Implements IBusinessItem.AggregationFunction

    Public Property DataType As Type Implements IBusinessItem.DataType

    Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements IBusinessItem.OpenModalWindowOnCellDoubleClick

    Public Property FontProperties As IFontProperties Implements IBusinessItem.FontProperties

    Public Property UrlDocumentation As String Implements IDocumentable.UrlDocumentation

    ''' <summary>
    ''' Empty here; derived classes override it to do their own setup when IInitialize.Initialize is
    ''' called.
    ''' </summary>
    Public Overridable Sub Initialize() Implements IInitialize.Initialize
    End Sub

    Public Overrides Function ToString() As String
        ' Returns Name as is, so an item with no name yields Nothing.
        Return Name
    End Function

    ''' <summary>
    ''' Private, so documentation can be read only through an IDocumentable reference.
    ''' </summary>
    Private Function IDocumentable_ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Me.CommonCatalog().ReadDocumentationOf(Me)
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Me.CommonCatalog().WriteDocumentationFor(Me, text)
    End Sub

    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' Returns True as soon as this item has its own documentation, without looking at
        ' descendants. Otherwise it returns True when any descendant reports IsDocumented, and
        ' that call recurses in turn. An undocumented parent with one documented grandchild gives
        ' True. An undocumented item with no descendants gives False, since Any on an empty
        ' sequence is False. Each descendant must implement IDocumentable or the DirectCast
        ' throws.
        Return If(Not Me.ExistsDocumentation(), Me.AllDescendants(Of IBusinessItem)().Any(Function(item As ICommonBusinessItem) DirectCast(item, IDocumentable).IsDocumented()), True)
    End Function

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentable.DocumentationItems
        ' Children that do not implement IDocumentableTreeItem are skipped.
        Return Items.OfType(Of IDocumentableTreeItem)
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentable.DocumentationParent
        ' The parent is looked up in Catalog rather than stored on the item, so Catalog must be
        ' set before this is called.
        Return Catalog.FindParentOf(Of IBusinessItem)(Me)
    End Function
End Class
