' Builds a per-user copy of a business item. The constructor reads every member of any
' ICommonBusinessItem into this class's plain properties, except Authorizations, which it clears.
' The user is used only on the nested Items, which go through the AuthorizedBusinessItems
' extension. The result is a separate ICommonBusinessItem that can be handed on or serialized at
' catalog priority.
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices

''' <summary>
''' The priority is Catalog, while CommonBusinessItem uses BasicObject, so the two types are ordered
''' differently wherever this attribute is read.
''' </summary>
<SerializationPriority(SerializationPriorities.Catalog)>
Public Class AuthorizedBusinessItem
    Implements ICommonBusinessItem

    ''' <summary>
    ''' Copies members from obj one by one. Any member added to ICommonBusinessItem must also be
    ''' assigned here, or the copy leaves it at its default.
    ''' </summary>
    Public Sub New(obj As ICommonBusinessItem, ByVal user As AuthorizableUser)
        Guid = obj.Guid
        Name = obj.Name
        ' The null-conditional call leaves NameDictionary as Nothing when obj has none, rather
        ' than throwing. The other assignments take obj's values directly, so reference-typed
        ' members such as the IExpression properties, Catalog and FontProperties point to the same
        ' objects as in obj.
        NameDictionary = obj.NameDictionary?.SydadexClone
        UrlDocumentation = obj.UrlDocumentation
        Description = obj.Description
        ObjectNature = obj.ObjectNature
        LovEnabled = obj.LovEnabled
        ' Authorizations is deliberately not carried over from obj. Code reading this copy will
        ' see Nothing here, not the source's authorization list.
        Authorizations = Nothing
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
        ' This is the only line that uses the user argument. The source's children pass through
        ' EmptyIfNull and then AuthorizedBusinessItems with that user, so the nested items are
        ' built for the same user as this one.
        Items = obj.Items.EmptyIfNull.AuthorizedBusinessItems(user)
    End Sub


    Public Property [ConditionalFormatting] As String Implements ICommonBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor
    Public Property [LovOrderBy] As IExpression Implements ICommonBusinessItem.LovOrderBy
    Public Property [LovPredicate] As IExpression Implements ICommonBusinessItem.LovPredicate
    Public Property [GeographyLatitudeField] As IExpression Implements ICommonBusinessItem.GeographyLatitudeField
    Public Property [GeographyLongitudeField] As IExpression Implements ICommonBusinessItem.GeographyLongitudeField
    Public Property [GeographyIdFieldLinkToMapAttribute] As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute

    Public Property [Hyperlink] As IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property [HyperlinkMode] As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode
    Public Property [Name] As String Implements ICommonBusinessItem.Name
    Public Property [Format] As String Implements ICommonBusinessItem.Format
    Public Property [Definition] As IExpression Implements ICommonBusinessItem.Definition
    Public Property [Catalog] As ICatalog Implements ICommonBusinessItem.Catalog
    Public Property [IsGeographyDimension] As Boolean Implements ICommonBusinessItem.IsGeographyDimension
    ''' <summary>
    ''' This member implements IBusinessItem.GeographyType, not a member of ICommonBusinessItem like
    ''' its neighbours. CommonBusinessItem does the same.
    ''' </summary>
    Public Property [GeographyType] As GeographyType Implements IBusinessItem.GeographyType
    Public Property [MapPath] As String Implements ICommonBusinessItem.MapPath
    Public Property [MapAttribute] As String Implements ICommonBusinessItem.MapAttribute
    Public Property IsHyperlink As Boolean Implements ICommonBusinessItem.IsHyperlink
    Public Property IsImage As Boolean Implements ICommonBusinessItem.IsImage


    Public Property Guid As String Implements ICommonBusinessItem.Guid
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonBusinessItem.Authorizations
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICommonBusinessItem.Items
    Public Property [AggregationFunction] As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
    Public Property [DataType] As Type Implements ICommonBusinessItem.DataType
    Public Property [OpenModalWindowOnCellDoubleClick] As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick
    Public Property [FontProperties] As IFontProperties Implements ICommonBusinessItem.Fontproperties
    Public Property NameDictionary As StringDictionary(Of String) Implements ICommonBusinessItem.NameDictionary
    Public Property [Description] As String Implements ICommonBusinessItem.Description
    Public Property [ObjectNature] As ObjectNature Implements ICommonBusinessItem.ObjectNature
    Public Property [LovEnabled] As Boolean? Implements ICommonBusinessItem.LovEnabled
    Public Property [UrlDocumentation] As String Implements ICommonBusinessItem.UrlDocumentation

End Class
