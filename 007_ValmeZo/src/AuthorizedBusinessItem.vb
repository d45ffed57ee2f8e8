' Makes a per-user copy of any ICommonBusinessItem. The constructor takes a source item and an
' AuthenticatedUser. It copies the formatting, list-of-values, geography, hyperlink and expression
' settings across, leaves Authorizations empty, and builds the child Items through
' AuthorizedBusinessItems for that same user. Every member is a plain auto-property implementing
' the business item interfaces, so the copy can be passed wherever an ICommonBusinessItem is
' expected. The SerializationPriority attribute gives it the CommonBusinessItem priority.
Imports Sydadex.Sql

<SerializationPriority([SerializationPriorities].CommonBusinessItem)> Partial Public Class AuthorizedBusinessItem
    Implements ICommonBusinessItem

    Public Property ConditionalFormatting As String Implements IBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements IBusinessItem.BackgroundColor

    ''' <summary>
    ''' Builds a per-user copy of an entry. Only Translations goes through SydadexClone; every other
    ''' property is assigned as it is from the source.
    ''' </summary>
    Public Sub New(obj As ICommonBusinessItem, user As AuthenticatedUser)
        Guid = obj.Guid
        Name = obj.Name
        ' The null-conditional call leaves Translations as Nothing when the source has none,
        ' instead of calling SydadexClone on a null list.
        Translations = obj.Translations?.SydadexClone()
        UrlDocumentation = obj.UrlDocumentation
        Description = obj.Description
        ObjectNature = obj.ObjectNature
        LovEnabled = obj.LovEnabled
        ' Authorizations is not taken from the source; the copy starts with Nothing whatever the
        ' source held.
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
        ' Items is the one member that depends on the user. The source children go through
        ' EmptyIfNull and then AuthorizedBusinessItems with the same user, so the child list comes
        ' from that call rather than being assigned from the source directly.
        Items = obj.Items.EmptyIfNull().AuthorizedBusinessItems(user)
    End Sub

    Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy

    Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate

    ''' <summary>
    ''' No default is declared here, unlike CommonBusinessItem where LovOrderMode starts at Asc; the
    ''' constructor always copies the source value.
    ''' </summary>
    Public Property LovOrderMode As OrderMode Implements ICommonBusinessItem.LovOrderMode

    Public Property GeographyLatitudeField As IExpression Implements IBusinessItem.GeographyLatitudeField

    Public Property GeographyLongitudeField As IExpression Implements IBusinessItem.GeographyLongitudeField

    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements IBusinessItem.GeographyIdFieldLinkToMapAttribute

    Public Property Hyperlink As IExpression Implements IBusinessItem.Hyperlink

    Public Property HyperlinkMode As HyperlinkMode Implements IBusinessItem.HyperlinkMode

    Public Property Name As String Implements INamed.Name

    Public Property Format As IFormat Implements IFormattedInput.Format

    Public Property Definition As IExpression Implements IBusinessItem.Definition

    Public Property Catalog As ICatalog Implements IBusinessItem.Catalog

    Public Property IsGeographyDimension As Boolean Implements IBusinessItem.IsGeographyDimension

    Public Property GeographyType As GeographyType Implements IBusinessItem.GeographyType

    Public Property MapPath As String Implements IBusinessItem.MapPath

    Public Property MapAttribute As String Implements IBusinessItem.MapAttribute

    Public Property Guid As String Implements IBusinessItem.Guid

    ''' <summary>
    ''' Nothing after construction; any authorization data stays on the source item.
    ''' </summary>
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements IAuthorizable.Authorizations

    Public Property Items As IEnumerable(Of IBusinessItem) Implements IBusinessItemContainer.Items

    Public Property AggregationFunction As AggregationTypes Implements IBusinessItem.AggregationFunction

    Public Property DataType As Type Implements IBusinessItem.DataType

    Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements IBusinessItem.OpenModalWindowOnCellDoubleClick

    ''' <summary>
    ''' May be Nothing when the source had no translations; see the null-conditional copy in the
    ''' constructor.
    ''' </summary>
    Public Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations

    Public Property Description As String Implements ICommonBusinessItem.Description

    Public Property ObjectNature As ObjectNature Implements ICommonBusinessItem.ObjectNature

    ''' <summary>
    ''' Nullable, so a source holding Nothing passes that unset state through unchanged.
    ''' </summary>
    Public Property LovEnabled As Boolean? Implements ICommonBusinessItem.LovEnabled


    Public Property FontProperties As IFontProperties Implements IBusinessItem.FontProperties

    Public Property UrlDocumentation As String Implements IDocumentable.UrlDocumentation
End Class
