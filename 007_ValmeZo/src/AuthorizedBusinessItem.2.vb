' Builds a per-user copy of a business item: the constructor reads every setting from any
' ICommonBusinessItem onto this class's auto-properties, so the result can be passed wherever that
' interface is expected. Only two members differ from the source. Authorizations is left Nothing,
' and the child Items are replaced by what AuthorizedBusinessItems returns for the same user.
' Translations goes through SydadexClone instead of being assigned. Value-typed settings are read
' once, at construction, while other reference-typed values are assigned directly and so point at
' the same objects as the source.
Imports System.ComponentModel
Imports Sydadex.Sql

''' <summary>
''' The attribute ranks this type at VeryHigh in serialization priority; its effect depends on the
''' serializer that reads SerializationPriority.
''' </summary>
<SerializationPriority(SerializationPriorities.VeryHigh)>
Public Class AuthorizedBusinessItem
    Implements ICommonBusinessItem 'This interface will only be used for the unauthorized user

    ''' <summary>
    ''' obj must not be Nothing, because its members are read without checks. user is consulted only
    ''' when building Items; every other member comes from obj alone.
    ''' </summary>
    Public Sub New(obj As ICommonBusinessItem, user As AuthenticatedUser)
        Me.Guid = obj.Guid
        Me.AlternativeGuids = obj.AlternativeGuids
        Me.ForbiddenTables = obj.ForbiddenTables
        Me.Name = obj.Name
        ' The null-conditional call runs SydadexClone only when the source has a list. A source
        ' whose Translations is Nothing gives Nothing here instead of throwing.
        Me.Translations = obj.Translations?.SydadexClone
        Me.UrlDocumentation = obj.UrlDocumentation
        Me.Description = obj.Description
        Me.ObjectNature = obj.ObjectNature


        Me.LovEnabled = obj.LovEnabled
        ' Set explicitly instead of copied, so no authorization list from the source reaches this
        ' object. Any code that reads Authorizations from an instance of this class must cope with
        ' Nothing.
        Me.Authorizations = Nothing
        Me.Catalog = obj.Catalog
        Me.Format = obj.Format
        Me.ConditionalFormatting = obj.ConditionalFormatting
        Me.BackgroundColor = obj.BackgroundColor
        Me.FontProperties = obj.FontProperties
        Me.Hyperlink = obj.Hyperlink
        Me.HyperlinkMode = obj.HyperlinkMode
        Me.GeographyType = obj.GeographyType
        Me.IsGeographyDimension = obj.IsGeographyDimension
        Me.GeographyLatitudeField = obj.GeographyLatitudeField
        Me.GeographyLongitudeField = obj.GeographyLongitudeField
        Me.GeographyIdFieldLinkToMapAttribute = obj.GeographyIdFieldLinkToMapAttribute
        Me.MapPath = obj.MapPath
        Me.MapAttribute = obj.MapAttribute
        Me.LovOrderBy = obj.LovOrderBy
        Me.LovOrderMode = obj.LovOrderMode
        Me.LovPredicate = obj.LovPredicate
        Me.Definition = obj.Definition
        Me.AggregationFunction = obj.AggregationFunction
        Me.DataType = obj.DataType
        Me.CellDoubleClickAction = obj.CellDoubleClickAction
        Me.IdColumn = obj.IdColumn
        Me.IdParentColumn = obj.IdParentColumn
        Me.ShortName = obj.ShortName
        Me.ShortcutTargetGuid = obj.ShortcutTargetGuid
        Me.WrapText = obj.WrapText
        Me.ShowAsView = obj.ShowAsView
        ' EmptyIfNull means a source with no Items still reaches AuthorizedBusinessItems, as an
        ' empty sequence, instead of a null. For example, obj.Items = Nothing gives Items =
        ' AuthorizedBusinessItems over zero elements. The DirectCast only restates the type the
        ' property already has.
        Me.Items =
            DirectCast(obj.Items, IEnumerable(Of IBusinessItem)).EmptyIfNull.AuthorizedBusinessItems(
                user)
    End Sub

    ''' <summary>
    ''' Each property below is a plain auto-property bound to an ICommonBusinessItem member. Its
    ''' value is the one the constructor copied and may be reassigned afterwards.
    ''' </summary>
    Public Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor
    Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy
    Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate
    Public Property LovOrderMode As OrderMode Implements ICommonBusinessItem.LovOrderMode
    Public Property GeographyLatitudeField As IExpression Implements ICommonBusinessItem.GeographyLatitudeField
    Public Property GeographyLongitudeField As IExpression Implements ICommonBusinessItem.GeographyLongitudeField
    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute

    Public Property Hyperlink As IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode
    Public Property Name As String Implements ICommonBusinessItem.Name
    Public Property Format As IFormat Implements ICommonBusinessItem.Format
    Public Property Definition As IExpression Implements ICommonBusinessItem.Definition
    Public Property Catalog As ICatalog Implements ICommonBusinessItem.Catalog

    Public Property IsGeographyDimension As Boolean Implements ICommonBusinessItem.IsGeographyDimension
    Public Property GeographyType As GeographyType Implements ICommonBusinessItem.GeographyType
    Public Property MapPath As String Implements ICommonBusinessItem.MapPath
    Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute

    Public Property Guid As String Implements ICommonBusinessItem.Guid
    Public Property AlternativeGuids As List(Of String) Implements ICommonBusinessItem.AlternativeGuids
    Public Property ForbiddenTables As IEnumerable(Of String) Implements ICommonBusinessItem.ForbiddenTables
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonBusinessItem.Authorizations
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICommonBusinessItem.Items
    Public Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
    Public Property DataType As Type Implements ICommonBusinessItem.DataType
    ''' <summary>
    ''' Not part of ICommonBusinessItem and not set by the constructor, so it stays False unless a
    ''' caller sets it after construction.
    ''' </summary>
    Public Property OpenModalWindowOnCellDoubleClick As Boolean
    Public Property CellDoubleClickAction As CellDoubleClickAction Implements ICommonBusinessItem.CellDoubleClickAction
    Public Property IdColumn As IExpression Implements ICommonBusinessItem.IdColumn
    Public Property IdParentColumn As IExpression Implements ICommonBusinessItem.IdParentColumn
    Public Property ShortName As String Implements ICommonBusinessItem.ShortName
    Public Property ShortcutTargetGuid As String Implements ICommonBusinessItem.ShortcutTargetGuid
    Public Property WrapText As Boolean Implements ICommonBusinessItem.WrapText
    Public Property ShowAsView As Boolean Implements ICommonBusinessItem.ShowAsView
    Public Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations
    Public Property Description As String Implements ICommonBusinessItem.Description
    Public Property ObjectNature As ObjectNature Implements ICommonBusinessItem.ObjectNature
    Public Property LovEnabled As Nullable(Of Boolean) Implements ICommonBusinessItem.LovEnabled
    Public Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties
    Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation

    Public Sub WriteDocumentation(text As String) Implements IDocumentableTreeItem.WriteDocumentation
        Throw New NotImplementedException()
    End Sub

    Public Function ReadDocumentation() As String Implements IDocumentableTreeItem.ReadDocumentation
        Throw New NotImplementedException()
    End Function

    Public Function IsDocumented() As Boolean Implements IDocumentableTreeItem.IsDocumented
        Throw New NotImplementedException()
    End Function

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        Throw New NotImplementedException()
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        Throw New NotImplementedException()
    End Function
End Class
