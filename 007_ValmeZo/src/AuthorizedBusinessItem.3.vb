' Builds a per-user view of a business item by copying each interface property from another
' ICommonBusinessItem in the constructor, leaving the source untouched. The user matters only for
' the child Items, which are rebuilt through AuthorizedBusinessItems. Authorizations is always
' Nothing on the result. The documentation-tree members are fixed stubs, so an instance never
' stores, reads or exposes documentation.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Public Class AuthorizedBusinessItem
    Implements ICommonBusinessItem


    ''' <summary>
    ''' Translations, Authorizations and Items are handled specially. Every other property takes the
    ''' value obj returns as is, so reference-typed values such as Format, Catalog or the SQL
    ''' expressions point to the same objects that obj returned rather than to new ones.
    ''' </summary>
    Public Sub New(obj As ICommonBusinessItem, user As AuthenticatedUser)
        Guid = obj.Guid
        Name = obj.Name
        ' The null-conditional ?. keeps this property Nothing when the source has no Translations
        ' instead of throwing. Otherwise the list is replaced by the result of SydadexClone, and
        ' no other property is treated this way.
        Translations = obj.Translations?.SydadexClone
        UrlDocumentation = obj.UrlDocumentation
        Description = obj.Description
        ObjectNature = obj.ObjectNature
        LovEnabled = obj.LovEnabled
        ' Whatever authorizations the source holds, none are carried onto this item.
        Authorizations = Nothing
        Catalog = obj.Catalog
        Format = obj.Format
        ConditionalFormatting = obj.ConditionalFormatting
        BackgroundColor = obj.BackgroundColor
        FontProperties = obj.FontProperties
        Hyperlink = obj.Hyperlink
        HyperlinkMode = obj.HyperlinkMode
        GeographyType = obj.GeographyType
        IsGeographyDimension = obj.IsGeographyDimension
        GeographyLatitudeField = obj.GeographyLatitudeField
        GeographyLongitudeField = obj.GeographyLongitudeField
        GeographyIdFieldLinkToMapAttribute = obj.GeographyIdFieldLinkToMapAttribute

        MapPath = obj.MapPath
        MapAttribute = obj.MapAttribute

        LovOrderBy = obj.LovOrderBy
        LovOrderMode = obj.LovOrderMode

        LovPredicate = obj.LovPredicate

        Definition = obj.Definition
        AggregationFunction = obj.AggregationFunction

        DataType = obj.DataType
        OpenModalWindowOnCellDoubleClick = obj.OpenModalWindowOnCellDoubleClick
        ' This is the only use of the user argument. obj.Items goes through EmptyIfNull before
        ' AuthorizedBusinessItems(user), so the child list is produced for this user instead of
        ' being taken from the source as is.
        Items = obj.Items.EmptyIfNull.AuthorizedBusinessItems(user)

    End Sub


    Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting
    Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor

    Property LovOrderBy As Sql.IExpression Implements ICommonBusinessItem.LovOrderBy
    Property LovPredicate As Sql.IExpression Implements ICommonBusinessItem.LovPredicate
    Property LovOrderMode As OrderMode Implements ICommonBusinessItem.LovOrderMode

    Property GeographyLatitudeField As Sql.IExpression Implements ICommonBusinessItem.GeographyLatitudeField
    Property GeographyLongitudeField As Sql.IExpression Implements ICommonBusinessItem.GeographyLongitudeField

    Property GeographyIdFieldLinkToMapAttribute As Sql.IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute
    Property Hyperlink As Sql.IExpression Implements ICommonBusinessItem.Hyperlink
    Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode

    Property Name As String Implements ICommonBusinessItem.Name
    Property Format As IFormat Implements ICommonBusinessItem.Format
    Property Definition As Sql.IExpression Implements ICommonBusinessItem.Definition
    Property Catalog As Sql.ICatalog Implements ICommonBusinessItem.Catalog
    Property IsGeographyDimension As Boolean Implements ICommonBusinessItem.IsGeographyDimension
    Property GeographyType As Sql.GeographyType Implements ICommonBusinessItem.GeographyType
    Property MapPath As String Implements ICommonBusinessItem.MapPath
    Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute
    Property Guid As String Implements ICommonBusinessItem.Guid
    Property Authorizations As IEnumerable(Of Sql.IAuthorization) Implements ICommonBusinessItem.Authorizations
    Property Items As IEnumerable(Of Sql.IBusinessItem) Implements ICommonBusinessItem.Items
    Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction

    Property DataType As Type Implements ICommonBusinessItem.DataType


    Property OpenModalWindowOnCellDoubleClick As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick
    Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations

    Property Description As String Implements ICommonBusinessItem.Description
    Property ObjectNature As ObjectNature Implements ICommonBusinessItem.ObjectNature
    Property LovEnabled As Boolean?   Implements ICommonBusinessItem.LovEnabled
    Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties
    Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation
    ''' <summary>
    ''' Documentation support is inert. Text passed here is discarded, so a later ReadDocumentation
    ''' still returns Nothing and IsDocumented stays False.
    ''' </summary>
    Public Sub WriteDocumentation(text As String) Implements IDocumentableTreeItem.WriteDocumentation
    End Sub

    Public Function ReadDocumentation() As String Implements IDocumentableTreeItem.ReadDocumentation
        Return Nothing
    End Function

    Public Function IsDocumented() As Boolean Implements IDocumentableTreeItem.IsDocumented
        Return False
    End Function

    ''' <summary>
    ''' An Iterator Function with no Yield produces an empty sequence, so this item reports no
    ''' documentation children, and DocumentationParent likewise returns Nothing.
    ''' </summary>
    Iterator Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItem.DocumentationItems
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        Return Nothing
    End Function


End Class
