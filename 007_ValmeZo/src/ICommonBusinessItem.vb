' Declares the settings that business items carry on top of IBusinessItem. It can also hold
' documentable children through IDocumentableTreeItemContainer. CubeBusinessItem casts a source
' item to this interface to copy its Format.
Imports Sydadex.Sql

''' <summary>
''' A catalog item (dimension, measure, folder, filter) with its display, list-of-values, geography
''' and documentation settings, as CommonBusinessItem, UserBusinessItem and AuthorizedBusinessItem
''' implement it.
''' </summary>
Public Interface ICommonBusinessItem
    Inherits IBusinessItem, IDocumentableTreeItemContainer
    Property Translations As List(Of ITranslation)
    ''' <summary>
    ''' Nullable, so an unset value stays distinct from False.
    ''' </summary>
    Property LovEnabled As Boolean?
    ''' <summary>
    ''' Ordering, filtering and geography fields are expressions rather than fixed values.
    ''' </summary>
    Property LovOrderBy As IExpression
    Property LovPredicate As IExpression
    Property LovOrderMode As OrderMode
    Property Format As IFormat
    Property GeographyLatitudeField As IExpression
    Property GeographyLongitudeField As IExpression
    Property GeographyIdFieldLinkToMapAttribute As IExpression
    Property ShortcutTargetGuid As String
    Property Description As String
    Property UrlDocumentation As String
    Property ShortName As String
    Property ObjectNature As ObjectNature
    Property Hyperlink As IExpression
    Property HyperlinkMode As HyperlinkMode
    Property ConditionalFormatting As String
    Property BackgroundColor As NamedColor
    Property AggregationFunction As AggregationTypes
    ''' <summary>
    ''' Holds a System.Type, not a SQL type name.
    ''' </summary>
    Property DataType As Type
    Property CellDoubleClickAction As CellDoubleClickAction
    Property FontProperties As IFontProperties
    ''' <summary>
    ''' IdColumn and IdParentColumn are both expressions, set independently of each other.
    ''' </summary>
    Property IdColumn As IExpression
    Property IdParentColumn As IExpression
    Property WrapText As Boolean
    Property ShowAsView As Boolean
End Interface
