' Defines a business item that can be built from any ICommonBusinessItem and then takes part in a
' documentation tree. The copy constructor reads the source's catalog first and uses it to build
' the definition and a name for the copy. SetCatalog later moves the item and its definition to
' another catalog together. IsDocumented, DocumentationItems and DocumentationParent walk the tree
' through Items, Dashboard and Catalog.
Imports Sydadex.Sql


<SDL("USER BUSINESS ITEM")>
Partial Public Class UserBusinessItem
    Implements ICommonBusinessItem


    Sub New()

    End Sub

    ''' <summary>
    ''' Copies display, geography, hyperlink and list-of-values settings from the source.
    ''' Authorizations, Items, Translations, LovOrderBy, LovOrderMode and Guid are not copied, so
    ''' the copy keeps its own fresh Guid.
    ''' </summary>
    Sub New(item As ICommonBusinessItem)
        ' Catalog must be assigned first, because the Definition and Name lines below read it.
        Catalog = item.Catalog
        ' The copy's definition is an expression built from the source's unique name, so it refers
        ' to the source item instead of duplicating the source's definition.
        Definition = item.UniqueName().ToExpression(Catalog)
        Format = item.Format

        GeographyType = item.GeographyType
        IsGeographyDimension = item.IsGeographyDimension
        GeographyLatitudeField = item.GeographyLatitudeField
        GeographyLongitudeField = item.GeographyLongitudeField
        MapAttribute = item.MapAttribute
        MapPath = item.MapPath

        HyperlinkMode = item.HyperlinkMode
        Hyperlink = item.Hyperlink

        ' The name comes from NextAvaliableName, given the source name and the Name of each item
        ' in the catalog, rather than being copied as is.
        Name = Catalog.AllItems.NextAvaliableName(Function(obj As ICommonBusinessItem) obj.Name, item.Name)
        UrlDocumentation = item.UrlDocumentation
        Description = item.Description
        ObjectNature = item.ObjectNature

        LovEnabled = item.LovEnabled
        LovPredicate = item.LovPredicate
        AggregationFunction = item.AggregationFunction
        DataType = item.DataType
        BackgroundColor = item.BackgroundColor
        FontProperties = item.FontProperties
        CellDoubleClickAction = item.CellDoubleClickAction
        WrapText = item.WrapText
    End Sub

    Public Property Authorizations As IEnumerable(Of Sql.IAuthorization) Implements ICommonBusinessItem.Authorizations
    Public Property Catalog As Sql.ICatalog Implements ICommonBusinessItem.Catalog
    ''' <summary>
    ''' Not part of the interface; when set, DocumentationParent looks up the parent in the
    ''' dashboard instead of the catalog.
    ''' </summary>
    Public Property Dashboard As Dashboard
    Public Property Items As IEnumerable(Of Sql.IBusinessItem) Implements Sql.IBusinessItem.Items
    Public Property Definition As Sql.IExpression Implements ICommonBusinessItem.Definition
    Public Property Format As IFormat Implements ICommonBusinessItem.Format
    Public Property GeographyType As GeographyType Implements ICommonBusinessItem.GeographyType
    ''' <summary>
    ''' The copy constructor never assigns this property, so each instance keeps the value made by
    ''' Maths.CreateGuid when it is constructed.
    ''' </summary>
    Public Property Guid As String = Maths.CreateGuid(8) Implements ICommonBusinessItem.Guid
    Public Property ShortcutTargetGuid As String Implements ICommonBusinessItem.ShortcutTargetGuid
    Public Property AlternativeGuids As List(Of String) Implements ICommonBusinessItem.AlternativeGuids
    Public Property IsGeographyDimension As Boolean Implements ICommonBusinessItem.IsGeographyDimension
    Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute
    Public Property MapPath As String Implements ICommonBusinessItem.MapPath
    Public Property Name As String Implements ICommonBusinessItem.Name
    Public Property LovOrderBy As Sql.IExpression Implements ICommonBusinessItem.LovOrderBy
    Public Property LovPredicate As Sql.IExpression Implements ICommonBusinessItem.LovPredicate
    Public Property LovOrderMode As OrderMode Implements ICommonBusinessItem.LovOrderMode
    Public Property GeographyLatitudeField As Sql.IExpression Implements ICommonBusinessItem.GeographyLatitudeField
    Public Property GeographyLongitudeField As Sql.IExpression Implements ICommonBusinessItem.GeographyLongitudeField
    Public Property GeographyIdFieldLinkToMapAttribute As Sql.IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute
    Public Property Hyperlink As Sql.IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode
    Public Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor
    Public Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
    Public Property DataType As Type Implements ICommonBusinessItem.DataType
    Public Property CellDoubleClickAction As CellDoubleClickAction Implements ICommonBusinessItem.CellDoubleClickAction
    Public Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations
    Public Property Description As String Implements ICommonBusinessItem.Description
    Public Property ObjectNature As ObjectNature Implements ICommonBusinessItem.ObjectNature
    Public Property LovEnabled As Boolean? Implements ICommonBusinessItem.LovEnabled
    Public Property FontProperties As Common.IFontProperties Implements ICommonBusinessItem.FontProperties
    Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation
    ''' <summary>
    ''' Plain backing text for ReadDocumentation and WriteDocumentation.
    ''' </summary>
    Public Property Documentation As String
    Public Property IdColumn As Sql.IExpression Implements ICommonBusinessItem.IdColumn
    Public Property IdParentColumn As Sql.IExpression Implements ICommonBusinessItem.IdParentColumn
    Public Property ForbiddenTables As IEnumerable(Of String) Implements ICommonBusinessItem.ForbiddenTables
    Public Property ShortName As String Implements ICommonBusinessItem.ShortName
    Public Property WrapText As Boolean Implements ICommonBusinessItem.WrapText
    Public Property ShowAsView As Boolean Implements ICommonBusinessItem.ShowAsView

    ''' <summary>
    ''' Keeps the item and its definition on the same catalog. A null Definition is skipped, so the
    ''' catalog can be set before a definition exists.
    ''' </summary>
    Friend Sub SetCatalog(cat As ICommonCatalog)
        Catalog = cat
        If Definition Is Nothing = False Then
            Definition.Catalog = cat
        End If
    End Sub

    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Documentation
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Documentation = text
    End Sub

    ''' <summary>
    ''' The item counts as documented if it has its own text, or if any descendant reports
    ''' IsDocumented. With no text and no descendants the result is False.
    ''' </summary>
    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        If Documentation.IsNotNullOrEmpty() = False Then
            Return AllDescendants.Any(Function(item As ICommonBusinessItem) item.IsDocumented)
        End If
        Return True
    End Function


    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems

        ' A null Items gives an empty sequence, and children that are not IDocumentableTreeItem
        ' are left out.
        Return Items.EmptyIfNull.OfType(Of IDocumentableTreeItem)

    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        ' The catalog is offered as a fallback parent only when it is an ICommonCatalog with
        ' documentation configured; otherwise the fallback is Nothing.
        Dim cat = If(TypeOf Catalog Is ICommonCatalog AndAlso CType(Catalog, ICommonCatalog).IsDocumentationConfigured(), Catalog, Nothing)
        If Dashboard Is Nothing = False Then
            ' This is a reference comparison with the dashboard's UserBusinessItems, and on a
            ' match the fallback catalog is the parent.
            If Me Is Dashboard.UserBusinessItems Then
                Return cat
            Else
                Return Dashboard.UserBusinessItemsContainer.FindParentOf(Me)
            End If
        ElseIf Catalog Is Nothing = False Then
            ' If the catalog finds no parent, the fallback is used. For example, with a catalog
            ' that is not ICommonCatalog and no parent found, the result is Nothing.
            Return Catalog.FindParentOf(Me).IfIsNull(cat)
        End If
        Return Nothing
    End Function

End Class
