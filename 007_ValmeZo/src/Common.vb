' Builds user-specific copies of business items and describes groups of components that can nest.
' AuthorizedBusinessItem copies every descriptive property of an ICommonBusinessItem, leaves its
' own Authorizations empty, and rebuilds its children through ExtensionesDeIBusinessItem with the
' same user. CmlComponentGruop holds a mixed list of leaf CmlComponent entries and nested groups,
' which it can either sort for display or flatten into leaves. Two enums supply suffix choices,
' some with readable descriptions.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Framework_Common)>
Public Class AuthorizedBusinessItem
    Implements ICommonBusinessItem

    ''' <summary>
    ''' Copies the source item's properties one by one, so any property added to ICommonBusinessItem
    ''' must also be assigned here or the copy will keep its default value.
    ''' </summary>
    Public Sub New(obj As ICommonBusinessItem, user As AuthorizableUser)
        Guid = obj.Guid
        Name = obj.Name
        ' The null-conditional call leaves NameDictionary as Nothing when the source has none;
        ' otherwise it stores the SydadexClone result rather than the source's own dictionary.
        NameDictionary = obj.NameDictionary?.SydadexClone
        UrlDocumentation = obj.UrlDocumentation
        Description = obj.Description
        ObjectNature = obj.ObjectNature
        LovEnabled = obj.LovEnabled
        ' The copy deliberately carries no authorization list, whatever the source had.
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
        ' EmptyIfNull means a source with no Items still gives AuthorizedBusinessItems an empty
        ' sequence. The same user is passed, so the child items are built for the same user as
        ' this item.
        Items = ExtensionesDeIBusinessItem.AuthorizedBusinessItems(obj.Items.EmptyIfNull, user)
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

    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements IAuthorizableBusinessItem.Authorizations

    Public Property Items As IEnumerable(Of IBusinessItem) Implements IBusinessItem.Items

    Public Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction

    Public Property DataType As Type Implements ICommonBusinessItem.DataType

    Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick

    Public Property NameDictionary As StringDictionary(Of String) Implements IHasTranslatedName.NameDictionary

    Public Property Description As String Implements ICommonBusinessItem.Description

    Public Property ObjectNature As ObjectNature Implements ICommonBusinessItem.ObjectNature

    Public Property LovEnabled As Boolean? Implements ILovable.LovEnabled

    Public Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties

    Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation

End Class

<SDL("COMPONENTS")>
Public Class CmlComponentGruop
    Implements ICmlComponent

    Public Property Name As String Implements ICmlComponent.Name

    <Content>
    Public Property Items As IEnumerable(Of ICmlComponent)

    Public ReadOnly Property ItemsOrdered As IEnumerable(Of ICmlComponent)
        Get
            ' Sorting on a Boolean in descending order puts True first, so leaves come before
            ' groups, and each part is sorted by name. For example, group B, leaf Z, leaf A and
            ' group A come out as leaf A, leaf Z, group A, group B.
            Return Items.OrderByDescending(Function(cml) TypeOf cml Is CmlComponent).ThenBy(Function(cml) cml.Name)
        End Get
    End Property

    ''' <summary>
    ''' Walks the tree depth first and yields only leaves, in their stored order rather than the
    ''' ItemsOrdered order.
    ''' </summary>
    Public Iterator Function AllComponents() As IEnumerable(Of CmlComponent)
        ' When Items is Nothing, EmptyIfNull makes the group yield nothing instead of failing.
        For Each item In Items.EmptyIfNull
            If TypeOf item Is CmlComponent Then
                Yield item
            Else
                ' Any entry that is not a leaf is treated as a nested group, and its leaves are
                ' yielded in place. For example, leaf A followed by a group holding leaves B and C
                ' yields A, B, C.
                For Each cmpt In item.Cast(Of CmlComponentGruop).AllComponents
                    Yield cmpt
                Next
            End If
        Next
    End Function
End Class

Public Enum SqlSufix
    None

    ''' <summary>
    ''' Only Batch and Service carry a Description; None and Template have none.
    ''' </summary>
    <Description("Procesos batch")>
    Batch

    <Description("Servicio Web")>
    Service
    Template
End Enum

Public Enum CshtmlSufix
    None
    Layout
    Special
End Enum
