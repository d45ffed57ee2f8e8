Imports Sydadex.Sql

''' <summary>
''' Base class for catalog items such as dimensions and measures, holding their formatting,
''' geography, list-of-values and documentation settings.
''' </summary>
<SerializationPriority(SerializationPriorities.Priority_1)>
Public Class CommonBusinessItem
    Implements ICommonBusinessItem, IAIBusinessItem

    Implements IInitialize

    ''' <summary>
    ''' Properties start at their declared defaults: LovOrderBy Nothing, ObjectNature Default,
    ''' LovOrderMode Asc and WrapText False.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Translations of the businessItem
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property Translations As List(Of ITranslation) _
        Implements ICommonBusinessItem.Translations

    ''' <summary>
    ''' Indicates whether dimension could be show in Lov (&lt; 200 items) If FALSE represent a BigTable
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property LovEnabled As Boolean? Implements ICommonBusinessItem.LovEnabled

    ''' <summary>
    ''' Expression used as Order when View the items of this dimension
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LovOrderBy As IExpression = Nothing Implements ICommonBusinessItem.LovOrderBy

    ''' <summary>
    ''' Nombre del Objeto
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property Name As String Implements ICommonBusinessItem.Name

    ''' <summary>
    ''' Formato del Objeto
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Format As IFormat Implements ICommonBusinessItem.Format

    ''' <summary>
    ''' ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property Definition As IExpression Implements ICommonBusinessItem.Definition

    ''' <summary>
    ''' Catálogo que utiliza esta dimensión
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property Catalog As ICatalog Implements ICommonBusinessItem.Catalog

    ''' <summary>
    ''' True means that this dimension represents a geographic information
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsGeographyDimension As Boolean Implements ICommonBusinessItem.IsGeographyDimension

    ''' <summary>
    ''' Private, so it can be read or set only through IBusinessItem.
    ''' </summary>
    Private Property GeographyType As GeographyType Implements IBusinessItem.GeographyType

    ''' <summary>
    ''' In case of a dimension of type geography contains the Latitude Field equivalent
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GeographyLatitudeField As IExpression Implements ICommonBusinessItem.GeographyLatitudeField

    ''' <summary>
    ''' In case of a dimension of type geography contains the Longitud Field equivalent
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GeographyLongitudeField As IExpression Implements ICommonBusinessItem.GeographyLongitudeField

    ''' <summary>
    ''' In case of a dimension of type MapPath, contains the name of the map (without the .svg)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MapPath As String Implements ICommonBusinessItem.MapPath

    ''' <summary>
    ''' If the information is only linked at one level of the map (Province, City, State, etc..,
    ''' Indicates the level level
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute

    ''' <summary>
    ''' Indicates the field that contains the Id for link with the defined geographical map
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute

    ''' <summary>
    ''' This is the identifier that views match against exclusion lists and use to look the item
    ''' up again in its catalog.
    ''' </summary>
    Public Property Guid As String Implements ICommonBusinessItem.Guid

    Public Property ShortcutTargetGuid As String Implements ICommonBusinessItem.ShortcutTargetGuid

    Public Property AlternativeGuids As List(Of String) Implements ICommonBusinessItem.AlternativeGuids

    ''' <summary>
    ''' Descripción del objeto
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Description As String Implements ICommonBusinessItem.Description

    ''' <summary>
    ''' Overridable, so a subclass can report a different nature than the Default set here.
    ''' </summary>
    Overridable Property ObjectNature As ObjectNature = ObjectNature.Default Implements ICommonBusinessItem.ObjectNature

    Property Authorizations As IEnumerable(Of IAuthorization) Implements IBusinessItem.Authorizations

    Public Overridable Property Items As IEnumerable(Of IBusinessItem) Implements IBusinessItem.Items

    Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate

    Public Property LovOrderMode As OrderMode = OrderMode.Asc Implements ICommonBusinessItem.LovOrderMode

    Public Property Hyperlink As IExpression Implements ICommonBusinessItem.Hyperlink

    Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode

    Public Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting

    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor

    Public Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction

    Public Property DataType As Type Implements ICommonBusinessItem.DataType

    Public Property CellDoubleClickAction As CellDoubleClickAction Implements ICommonBusinessItem.CellDoubleClickAction

    Public Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties

    ''' <summary>
    ''' Only Serverside
    ''' </summary>
    Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation

    Property IdColumn As IExpression Implements ICommonBusinessItem.IdColumn

    Property IdParentColumn As IExpression Implements ICommonBusinessItem.IdParentColumn

    Private ReadOnly Property BusinessItem1 As ICommonBusinessItem Implements IAIBusinessItem.BusinessItem
        Get
            Return Me
        End Get
    End Property

    Public Property ForbiddenTables As IEnumerable(Of String) Implements ICommonBusinessItem.ForbiddenTables

    Public Property ShortName As String Implements ICommonBusinessItem.ShortName

    Public Property WrapText As Boolean = False Implements ICommonBusinessItem.WrapText
    Public Property ShowAsView As Boolean Implements ICommonBusinessItem.ShowAsView

#Region "BusinessItem IDocumentable"

    ''' <summary>
    ''' Reachable only through IAIBusinessItem. Nothing stays Nothing instead of becoming empty.
    ''' Cast is lazy, so a child that does not implement IAIBusinessItem fails only when the
    ''' sequence is enumerated.
    ''' </summary>
    Private ReadOnly Property Items1 As IEnumerable(Of IAIBusinessItem) Implements IAIBusinessItem.Items
        Get
            Return If(Items IsNot Nothing, Items.Cast(Of IAIBusinessItem)(), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Specific initialization function for every BusinessItem
    ''' </summary>
    ''' <param name="opt"></param>
    ''' <remarks></remarks>
    Public Overridable Sub Initialize(ByVal opt As InitializationOptions) Implements IInitialize.Initialize

    End Sub

    ''' <summary>
    ''' Returns Nothing when Name is unset.
    ''' </summary>
    Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Documentation text is stored by the catalog, not on the item itself. Reading and writing
    ''' both go through it.
    ''' </summary>
    Private Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Me.CommonCatalog.ReadDocumentationOf(Me)
    End Function

    Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Me.CommonCatalog.WriteDocumentationFor(Me, text)
    End Sub

    Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' An item counts as documented if it has its own documentation or any descendant does.
        ' Descendants are checked only when the item's own documentation is missing, and Any
        ' stops at the first documented one.
        Return If(Me.ExistsDocumentation(), True, Me.AllDescendants.Any(Function(item As ICommonBusinessItem) item.IsDocumented))
    End Function

    Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems

        ' Children that do not implement IDocumentableTreeItem are skipped silently, so the
        ' documentation tree can show fewer children than Items holds.
        Return Items.OfType(Of IDocumentableTreeItem)()

    End Function

    Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        ' The parent is not stored. It is found by searching the catalog on each call, which
        ' requires Catalog to implement IContainer(Of IBusinessItem).
        Return CType(Catalog, IContainer(Of IBusinessItem)).FindParentOf(Me)
    End Function

#End Region

End Class
