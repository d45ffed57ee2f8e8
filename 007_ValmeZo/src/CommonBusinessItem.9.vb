' A general business item that stores every ICommonBusinessItem member as a settable property.
' Several members are Overridable, so subclasses can replace how they are stored or computed.
' Initialize, from IInitialize, is a hook that does nothing here, and ToString shows the item by
' its Name.
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices

''' <summary>
''' Serialized at BasicObject priority, while AuthorizedBusinessItem uses Catalog priority.
''' </summary>
<SerializationPriority(SerializationPriorities.BasicObject)>
Public Class CommonBusinessItem
    Implements IInitialize
    Implements ICommonBusinessItem

    ''' <summary>
    ''' NameDictionary, LovEnabled, Name, Definition, Catalog, ObjectNature and Items are
    ''' Overridable. A derived class may change them, so do not assume they are simple stored
    ''' values.
    ''' </summary>
    Public Overridable Property [NameDictionary] As StringDictionary(Of String) Implements ICommonBusinessItem.NameDictionary
    Public Overridable Property [LovEnabled] As Boolean? Implements ICommonBusinessItem.LovEnabled
    Public Property [LovOrderBy] As IExpression Implements ICommonBusinessItem.LovOrderBy
    Public Overridable Property [Name] As String Implements ICommonBusinessItem.Name
    Public Property [Format] As String Implements ICommonBusinessItem.Format
    Public Overridable Property [Definition] As IExpression Implements ICommonBusinessItem.Definition
    Public Overridable Property [Catalog] As ICatalog Implements ICommonBusinessItem.Catalog
    Public Property [IsGeographyDimension] As Boolean Implements ICommonBusinessItem.IsGeographyDimension
    ''' <summary>
    ''' Declared Private, so GeographyType can be read or set only through an IBusinessItem
    ''' reference, not directly on a CommonBusinessItem.
    ''' </summary>
    Private Property GeographyType As GeographyType Implements IBusinessItem.GeographyType
    Public Property [GeographyLatitudeField] As IExpression Implements ICommonBusinessItem.GeographyLatitudeField
    Public Property [GeographyLongitudeField] As IExpression Implements ICommonBusinessItem.GeographyLongitudeField
    Public Property [MapPath] As String Implements ICommonBusinessItem.MapPath
    Public Property [MapAttribute] As String Implements ICommonBusinessItem.MapAttribute
    Public Property [GeographyIdFieldLinkToMapAttribute] As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute
    Public Property IsHyperlink As Boolean Implements ICommonBusinessItem.IsHyperlink
    Public Property IsImage As Boolean Implements ICommonBusinessItem.IsImage
    Public Property Guid As String Implements ICommonBusinessItem.Guid
    Public Property Description As String Implements ICommonBusinessItem.Description
    ''' <summary>
    ''' A new item starts as ObjectNature.Default until something assigns a different value.
    ''' </summary>
    Public Overridable Property [ObjectNature] As ObjectNature = ObjectNature.Default Implements ICommonBusinessItem.ObjectNature

    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonBusinessItem.Authorizations

    Public Overridable Property Items As IEnumerable(Of IBusinessItem) Implements ICommonBusinessItem.Items
    Public Property [LovPredicate] As IExpression Implements ICommonBusinessItem.LovPredicate
    Public Property [Hyperlink] As IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property [HyperlinkMode] As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode
    Public Property [ConditionalFormatting] As String Implements ICommonBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor
    Public Property [AggregationFunction] As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
    Public Property [DataType] As Type Implements ICommonBusinessItem.DataType
    Public Property [OpenModalWindowOnCellDoubleClick] As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick
    Public Property [FontProperties] As IFontProperties Implements ICommonBusinessItem.FontProperties

    Public Property [UrlDocumentation] As String Implements ICommonBusinessItem.UrlDocumentation

    ''' <summary>
    ''' Does nothing in this base class. Subclasses override it to do their own setup when called
    ''' through IInitialize.
    ''' </summary>
    Public Overridable Sub Initialize() Implements IInitialize.Initialize

    End Sub

    ''' <summary>
    ''' Returns Name, or Nothing when Name has not been set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
