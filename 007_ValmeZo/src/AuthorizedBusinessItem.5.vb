' Builds a per-user copy of a business item. The constructor copies each property below from a
' source ICommonBusinessItem into auto-implemented properties that implement the same interface,
' so the copy can be used wherever the source could. Most members are copied by reference, the
' authorization list is cleared, and only the child items are rebuilt using the given user.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.VeryLast)>
Public Class AuthorizedBusinessItem
    Implements ICommonBusinessItem

    ''' <summary>
    ''' obj is read on the first line, so a Nothing source fails at once; user is read only when the
    ''' child items are built.
    ''' </summary>
    Sub New(obj As ICommonBusinessItem, user As AuthorizableUser)
        Guid = obj.Guid
        Name = obj.Name
        ' The null-conditional call leaves NameDictionary as Nothing when the source has none. It
        ' is the only member passed through SydadexClone; the other reference members are assigned
        ' as they are and point at the source's objects.
        NameDictionary = obj.NameDictionary?.SydadexClone()
        UrlDocumentation = obj.UrlDocumentation
        Description = obj.Description
        ObjectNature = obj.ObjectNature
        LovEnabled = obj.LovEnabled
        ' Authorizations is not copied: the copy has no authorization list even when the source
        ' has one, so readers of it must handle Nothing.
        Authorizations = Nothing
        ' Catalog and the reference-typed members that follow, such as FontProperties and the
        ' IExpression values, are the source's own objects, so a change made through one item
        ' shows in the other.
        Catalog = obj.Catalog
        Format = obj.Format
        ConditionalFormatting = obj.ConditionalFormatting
        BackgroundColor = obj.BackgroundColor
        FontProperties = obj.FontProperties
        IsImage = obj.IsImage
        IsHyperlink = obj.IsHyperlink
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
        LovPredicate = obj.LovPredicate
        Definition = obj.Definition

        AggregationFunction = obj.AggregationFunction
        DataType = obj.DataType

        OpenModalWindowOnCellDoubleClick = obj.OpenModalWindowOnCellDoubleClick

        ' This is the only step that depends on user. The source's children, with EmptyIfNull
        ' applied first, are passed with the user to AuthorizedBusinessItems, and whatever
        ' sequence comes back becomes this item's children.
        Items = obj.Items.EmptyIfNull.AuthorizedBusinessItems(user)
    End Sub

    Public Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor
    Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy
    Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate
    Public Property GeographyLatitudeField As IExpression Implements ICommonBusinessItem.GeographyLatitudeField
    Public Property GeographyLongitudeField As IExpression Implements ICommonBusinessItem.GeographyLongitudeField
    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute
    Public Property Hyperlink As IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode
    Public Property Name As String Implements ICommonBusinessItem.Name
    Public Property Format As String Implements ICommonBusinessItem.Format
    Public Property Definition As IExpression Implements ICommonBusinessItem.Definition
    Public Property Catalog As ICatalog Implements ICommonBusinessItem.Catalog
    Public Property IsGeographyDimension As Boolean Implements ICommonBusinessItem.IsGeographyDimension
    Public Property GeographyType As GeographyType Implements ICommonBusinessItem.GeographyType
    Public Property MapPath As String Implements ICommonBusinessItem.MapPath
    Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute
    Public Property IsHyperlink As Boolean Implements ICommonBusinessItem.IsHyperlink
    Public Property IsImage As Boolean Implements ICommonBusinessItem.IsImage
    Public Property Guid As String Implements ICommonBusinessItem.Guid
    ''' <summary>
    ''' The constructor leaves this as Nothing, but it remains publicly settable.
    ''' </summary>
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonBusinessItem.Authorizations
    ''' <summary>
    ''' Holds the sequence built for the constructor's user, not the source's own list.
    ''' </summary>
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICommonBusinessItem.Items
    Public Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
    Public Property DataType As Type Implements ICommonBusinessItem.DataType
    Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick
    ''' <summary>
    ''' Unlike the other reference members, this holds a SydadexClone copy, or Nothing.
    ''' </summary>
    Public Property NameDictionary As StringDictionary(Of String) Implements ICommonBusinessItem.NameDictionary
    Public Property Description As String Implements ICommonBusinessItem.Description
    Public Property ObjectNature As ObjectNature Implements ICommonBusinessItem.ObjectNature
    Public Property LovEnabled As Boolean? Implements ICommonBusinessItem.LovEnabled
    Public Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties
    Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation
End Class
