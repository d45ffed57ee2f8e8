' Business item that stores display, geography, list-of-values, hyperlink, hierarchy and access
' settings as plain auto-properties behind ICommonBusinessItem, and implements documentation
' members that hand the work to the catalog. Reads and writes of documentation text go through the
' object returned by CommonCatalog(). IsDocumented walks the descendants, and DocumentationItems
' and DocumentationParent expose the item in a tree using Items and Catalog. Those two properties
' must therefore be assigned before the tree members are used.
Imports Sydadex.Sql
Imports System.Collections.Generic
<SerializationPriority(Sql.SerializationPriorities.Customizable)>
Public Class CommonBusinessItem
  Implements ICommonBusinessItem
  Implements IInitialize

Public Overridable Property Name As String Implements ICommonBusinessItem.Name
Public Property Format As IFormat Implements ICommonBusinessItem.Format
Public Overridable Property Definition As IExpression Implements ICommonBusinessItem.Definition
  Public Overridable Property Catalog As ICatalog Implements ICommonBusinessItem.Catalog
Public Property IsGeographyDimension() As Boolean Implements ICommonBusinessItem.IsGeographyDimension
''' <summary>
''' No initializer, so the list is Nothing until a caller assigns one; add to it only after that.
''' </summary>
Public Overridable Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations
  ''' <summary>
  ''' Private, yet it still implements the interface member, so it can be read and set only through
  ''' an IBusinessItem reference.
  ''' </summary>
  Private Property GeographyType As GeographyType Implements IBusinessItem.GeographyType

Public Property GeographyLatitudeField() As IExpression Implements ICommonBusinessItem.GeographyLatitudeField
Public Property GeographyLongitudeField As IExpression Implements ICommonBusinessItem.GeographyLongitudeField
Public Property MapPath As String Implements ICommonBusinessItem.MapPath
Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute
Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute

Public Property Guid As String Implements ICommonBusinessItem.Guid
  Public Property Description As String  Implements ICommonBusinessItem.Description
''' <summary>
''' Starts as ObjectNature.Default; subclasses may override.
''' </summary>
Public Overridable Property ObjectNature() As ObjectNature = ObjectNature.Default Implements ICommonBusinessItem.ObjectNature
Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonBusinessItem.Authorizations
''' <summary>
''' Nothing until assigned; DocumentationItems depends on it.
''' </summary>
Public Overridable Property Items As IEnumerable(Of IBusinessItem) Implements ICommonBusinessItem.Items
Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate
''' <summary>
''' Nullable gives three states, so Nothing is kept distinct from an explicit False.
''' </summary>
Public Overridable Property LovEnabled As Nullable(Of Boolean) Implements ICommonBusinessItem.LovEnabled
''' <summary>
''' Defaults to ascending order for the list of values.
''' </summary>
Public Property LovOrderMode As OrderMode = OrderMode.Asc Implements ICommonBusinessItem.LovOrderMode
Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy
Public Property Hyperlink As IExpression Implements ICommonBusinessItem.Hyperlink
Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode
Public Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting
Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor
Public Property AggregationFunction() As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
  ''' <summary>
  ''' Get the DataType for this items.
  ''' </summary>
Public Property DataType() As Type Implements ICommonBusinessItem.DataType
Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick

  ''' <summary>
  ''' Gets or sets the font properties
  ''' </summary>
  Public Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties

  ''' <summary>
  ''' Gets or sets the url of the application documentation
  ''' </summary>
  Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation

Public Property IdColumn() As IExpression Implements ICommonBusinessItem.IdColumn
      Public Property IdParentColumn() As IExpression Implements ICommonBusinessItem.IdParentColumn
      Public Property ForbiddenTables() As IEnumerable(Of String) Implements ICommonBusinessItem.ForbiddenTables

  ''' <summary>
  ''' Empty hook for IInitialize; subclasses override it to add their own setup.
  ''' </summary>
  Overridable Sub Initialize() Implements IInitialize.Initialize
  End Sub

  ''' <summary>
  ''' Name of the business item
  ''' </summary>
  ''' <returns>Name of the business item</returns>
  Public Overrides Function ToString() As String
    ' Returns Nothing when Name has not been set.
    Return Name
  End Function

  'INTERFAZ DE DOCUMENTABLE
  Private Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
    ' The text is not cached on the item; each call asks the catalog again.
    Return Me.CommonCatalog().ReadDocumentationOf(Me)
  End Function


  ''' <summary>
  ''' Writes the documentation of the current Object
  ''' </summary>
  ''' <param name="text">text with the documentation</param>
  ''' <remarks>The text passed as a parameters may containg HTML code for formatting the content</remarks>
  Public Sub WriteDocumentation(ByVal text As String) Implements IDocumentable.WriteDocumentation
    ' The text is stored by the catalog against this item, so nothing on the item itself changes.
    Me.CommonCatalog().WriteDocumentationFor(Me, text)
  End Sub

  Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
    ' Own documentation is enough. Otherwise this is True if any descendant business item is
    ' documented, and Any stops at the first hit. With no descendants it is False. For example, an
    ' undocumented item whose child has text returns True.
    If Not Me.ExistsDocumentation() Then Return Me.AllDescendants(Of IBusinessItem)().Any(Function(item As ICommonBusinessItem) item.IsDocumented)
    Return True
  End Function

  Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentable.DocumentationItems
    ' Keeps only the Items that implement IDocumentableTreeItem. Items must not be Nothing, or
    ' OfType throws.
    Return Me.Items.OfType(Of IDocumentableTreeItem)
  End Function

  Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentable.DocumentationParent
    ' Catalog must be set, or this throws a NullReferenceException.
    Return Catalog.FindParentOf(Me)
  End Function

End Class
