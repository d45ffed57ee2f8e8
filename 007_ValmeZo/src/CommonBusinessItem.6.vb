' Holds the settings of one business item as plain settable properties, most of them exposed
' through ICommonBusinessItem or IBusinessItem, with no logic running on assignment. The
' documentation members at the end delegate to catalog objects, so the item must be attached to a
' catalog before they are called. Tree links are resolved on demand: children come from Items and
' the parent is searched for in Catalog rather than stored.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.High)>
Public Class CommonBusinessItem : Implements ICommonBusinessItem, IInitialize

  Public Overridable Property Translations As List(Of ITranslation) _
  Implements ICommonBusinessItem.Translations

  Public Overridable Property LovEnabled As Boolean? _
  Implements ICommonBusinessItem.LovEnabled

  Public Overloads Property LovOrderBy As IExpression _
  Implements ICommonBusinessItem.LovOrderBy

  Public Overridable Property Name As String _
  Implements ICommonBusinessItem.Name

  Public Overloads Property Format As IFormat

  Public Overridable Property Definition As IExpression _
  Implements ICommonBusinessItem.Definition

  Public Overridable Property Catalog As ICatalog _
  Implements ICommonBusinessItem.Catalog

  Public Overloads Property IsGeographyDimension As Boolean _
  Implements ICommonBusinessItem.IsGeographyDimension

  ''' <summary>
  ''' Declared Private, so this value can only be read or set through an ICommonBusinessItem
  ''' reference, not through the class itself.
  ''' </summary>
  Private Property GeographyType As GeographyType _
  Implements ICommonBusinessItem.GeographyType

  Public Overloads Property GeographyLatitudeField As IExpression _
  Implements ICommonBusinessItem.GeographyLatitudeField

  Public Overloads Property GeographyLongitudeField As IExpression _
  Implements ICommonBusinessItem.GeographyLongitudeField

  Public Overloads Property MapPath As String _
  Implements ICommonBusinessItem.MapPath

  Public Overloads Property MapAttribute As String _
  Implements ICommonBusinessItem.MapAttribute

  Public Overloads Property GeographyIdFieldLinkToMapAttribute As IExpression _
  Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute

  Public Property [Guid] As String _
  Implements ICommonBusinessItem.Guid

  Public Overloads Property Description As String _
  Implements ICommonBusinessItem.Description

  ''' <summary>
  ''' New instances start as ObjectNature.Default until a caller assigns something else.
  ''' </summary>
  Public Overridable Property ObjectNature As ObjectNature = ObjectNature.Default _
  Implements ICommonBusinessItem.ObjectNature

  Public Overloads Property Authorizations As IEnumerable(Of IAuthorization) _
  Implements IBusinessItem.Authorizations

  Public Overridable Overloads Property Items As IEnumerable(Of IBusinessItem) _
  Implements ICommonBusinessItem.Items

  Public Overloads Property LovPredicate As IExpression _
  Implements ICommonBusinessItem.LovPredicate

  ''' <summary>
  ''' List-of-values ordering defaults to ascending when no mode is assigned.
  ''' </summary>
  Public Overloads Property LovOrderMode As OrderMode = OrderMode.Asc _
  Implements ICommonBusinessItem.LovOrderMode

  Public Overloads Property Hyperlink As IExpression _
  Implements ICommonBusinessItem.Hyperlink

  Public Overloads Property HyperlinkMode As HyperlinkMode _
  Implements ICommonBusinessItem.HyperlinkMode

  Public Overloads Property ConditionalFormatting As String _
  Implements ICommonBusinessItem.ConditionalFormatting

  Public Overloads Property BackgroundColor As NamedColor _
  Implements ICommonBusinessItem.BackgroundColor

  Public Overloads Property AggregationFunction As AggregationTypes _
  Implements IBusinessItem.AggregationFunction

  Public Overloads Property DataType As Type _
  Implements IBusinessItem.DataType

  Public Overloads Property OpenModalWindowOnCellDoubleClick As Boolean _
  Implements IBusinessItem.OpenModalWindowOnCellDoubleClick

  Public Overloads Property FontProperties As IFontProperties

  Public Property UrlDocumentation As String

  Public Property IdColumn As IExpression

  Public Property IdParentColumn As IExpression

  ''' <summary>
  ''' Intentionally empty; subclasses override it to do their own setup when IInitialize.Initialize
  ''' is invoked.
  ''' </summary>
  Public Overridable Sub Initialize() Implements IInitialize.Initialize
  End Sub

  ''' <summary>
  ''' Returns Name as it stands, so an item with no name yields Nothing.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Name
  End Function

#Region "IDocumentable"

  ''' <summary>
  ''' Private implementation, reachable only through IDocumentable; the text is fetched from the
  ''' common catalog by passing this item itself as the key.
  ''' </summary>
  Private Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
    Return Me.CommonCatalog.ReadDocumentationOf(Me)
  End Function

  Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
    Me.CommonCatalog.WriteDocumentationFor(Me, text)
  End Sub

  ''' <summary>
  ''' Short-circuits: own documentation is checked first, and the descendant walk stops at the first
  ''' documented descendant, so the whole subtree is visited only when nothing is documented.
  ''' </summary>
  Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
    Return Me.ExistsDocumentation() OrElse
      Me.AllDescendants(Of IBusinessItem).Any(Function(item As ICommonBusinessItem) item.IsDocumented())
  End Function

#End Region

#Region "IDocumentableTreeItemContainer"

  ''' <summary>
  ''' Only children that implement IDocumentableTreeItem appear; other entries in Items are left
  ''' out, and Items must be set for the filter to run.
  ''' </summary>
  Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
    Return Me.Items.OfType(Of IDocumentableTreeItem)()
  End Function

  ''' <summary>
  ''' The parent is not stored; it is located by searching Catalog for the IBusinessItem that
  ''' contains this one, so Catalog must be assigned.
  ''' </summary>
  Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
    Return Me.Catalog.FindParentOf(Of IBusinessItem)(Me)
  End Function
#End Region

End Class
