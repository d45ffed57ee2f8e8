' Holds the settings of one business item: its definition, formatting, list-of-values options,
' geography and map links, and child Items. The class also acts as its own AI-facing wrapper,
' returning itself as BusinessItem and its children as IAIBusinessItem. Documentation is read and
' written through the owning catalog. The documentation tree reaches children through Items and
' the parent by searching Catalog.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Neutral)>
Public Class CommonBusinessItem
    Implements ICommonBusinessItem
    Implements IAIBusinessItem
    Implements IInitialize

    Public Overridable Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations
    ''' <summary>
    ''' Nullable, so an unset value stays distinct from an explicit False.
    ''' </summary>
    Public Overridable Property LovEnabled As Boolean? Implements ICommonBusinessItem.LovEnabled
    Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy
    Public Overridable Property Name As String Implements ICommonBusinessItem.Name
    Public Property Format As IFormat Implements ICommonBusinessItem.Format
    Public Overridable Property Definition As IExpression Implements ICommonBusinessItem.Definition
    Public Overridable Property Catalog As ICatalog Implements ICommonBusinessItem.Catalog
    Public Property IsGeographyDimension As Boolean Implements ICommonBusinessItem.IsGeographyDimension
    ''' <summary>
    ''' Private, so GeographyType can be reached only through the IBusinessItem interface, not on
    ''' the class itself.
    ''' </summary>
    Private Property GeographyType As GeographyType Implements IBusinessItem.GeographyType
    Public Property GeographyLatitudeField As IExpression Implements ICommonBusinessItem.GeographyLatitudeField
    Public Property GeographyLongitudeField As IExpression Implements ICommonBusinessItem.GeographyLongitudeField
    Public Property MapPath As String Implements ICommonBusinessItem.MapPath
    Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute
    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute
    Public Property Guid As String Implements ICommonBusinessItem.Guid
    Public Property AlternativeGuids As List(Of String) Implements ICommonBusinessItem.AlternativeGuids
    Public Property Description As String Implements ICommonBusinessItem.Description
    ''' <summary>
    ''' Defaults to ObjectNature.Default, so a new item has a nature before any assignment. Derived
    ''' classes may override it.
    ''' </summary>
    Public Overridable Property ObjectNature As ObjectNature = ObjectNature.Default Implements ICommonBusinessItem.ObjectNature
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonBusinessItem.Authorizations
    ''' <summary>
    ''' Child items can be Nothing. AIItems guards against that, but DocumentationItems does not.
    ''' </summary>
    Public Overridable Property Items As IEnumerable(Of IBusinessItem) Implements ICommonBusinessItem.Items
    Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate
    ''' <summary>
    ''' Defaults to ascending order unless it is set otherwise.
    ''' </summary>
    Public Property LovOrderMode As OrderMode = OrderMode.Asc Implements ICommonBusinessItem.LovOrderMode
    Public Property Hyperlink As IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode
    Public Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor
    Public Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
    Public Property DataType As Type Implements ICommonBusinessItem.DataType
    Public Property CellDoubleClickAction As CellDoubleClickAction Implements ICommonBusinessItem.CellDoubleClickAction
    Public Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties
    Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation
    Public Property IdColumn As IExpression Implements ICommonBusinessItem.IdColumn
    Public Property IdParentColumn As IExpression Implements ICommonBusinessItem.IdParentColumn
    Public Property ForbiddenTables As IEnumerable(Of String) Implements ICommonBusinessItem.ForbiddenTables
    Public Property ShortName As String Implements ICommonBusinessItem.ShortName
    Public Property ShowAsView As Boolean Implements ICommonBusinessItem.ShowAsView

    Private ReadOnly Property BusinessItem As ICommonBusinessItem Implements IAIBusinessItem.BusinessItem
        Get
            ' The AI view and the business item are the same object, so no separate wrapper
            ' exists.
            Return Me
        End Get
    End Property

    Private ReadOnly Property AIItems As IEnumerable(Of IAIBusinessItem) Implements IAIBusinessItem.Items
        Get
            ' Cast is lazy: a child that does not implement IAIBusinessItem raises
            ' InvalidCastException only when the sequence is enumerated.
            Return If(Me.Items IsNot Nothing, Me.Items.Cast(Of IAIBusinessItem), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' An empty hook for derived classes; the options are ignored here.
    ''' </summary>
    Public Overridable Sub Initialize(opt As InitializationOptions) Implements IInitialize.Initialize

    End Sub
    Public Overrides Function ToString() As String
        ' The display text is Name, so an unnamed item shows as Nothing.
        Return Me.Name
    End Function

    Private Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        ' Reading and writing both go through CommonCatalog, and the item itself is passed to it.
        Return Me.CommonCatalog.ReadDocumentationOf(Me)
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Me.CommonCatalog.WriteDocumentationFor(Me, text)
    End Sub

    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' Returns True when this item has its own documentation or any descendant does. OrElse
        ' skips the walk over descendants once the item itself is documented. Each descendant must
        ' cast to ICommonBusinessItem and then to IDocumentable, or DirectCast throws.
        Return Me.ExistsDocumentation() OrElse (Me.AllDescendants.Any(Function(item) DirectCast(DirectCast(item, ICommonBusinessItem), IDocumentable).IsDocumented))
    End Function

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        ' Returns only the direct children that implement IDocumentableTreeItem. Items must not be
        ' Nothing, because OfType then throws ArgumentNullException.
        Return Me.Items.OfType(Of IDocumentableTreeItem)()
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        ' Finds the parent by searching the owning Catalog, so Catalog must be set. If the parent
        ' is not an IDocumentableTreeItemContainer, DirectCast throws. A Nothing result passes
        ' through as Nothing.
        Return DirectCast(DirectCast(Me.Catalog, IContainer(Of IBusinessItem)).FindParentOf(DirectCast(Me, IBusinessItem)), IDocumentableTreeItemContainer)
    End Function
End Class
