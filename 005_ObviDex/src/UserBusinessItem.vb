Imports ValmeZo
Imports Sydadex.Sql

<SDL("USER BUSINESS ITEM")> Partial Public Class UserBusinessItem : Implements ICommonBusinessItem

    ''' <summary>
    ''' Constructor por defecto
    ''' </summary>
    Public Sub New()
        Me.Guid = Maths.CreateGuid(8)
    End Sub

    ''' <summary>
    ''' Convierte un ICommonBusinessItem en un UserBusinessItem
    ''' </summary>
    ''' <param name="item">Elemento de negocio de referencia.</param>
    Public Sub New(item As ICommonBusinessItem)

        ' Chaining to the default constructor first gives the copy its own Guid instead of the
        ' source's, and Guid is a hash member, so the two items stay distinct.
        Me.New()

        ' Catalog is assigned first because the definition below and the unique-name lookup both
        ' read Me.Catalog. A source without a catalog makes the name lookup throw
        ' NullReferenceException, and a source that is not an IBusinessItem makes these casts
        ' throw InvalidCastException.
        Me.Catalog = CType(item, IBusinessItem).Catalog
        ' The copy is defined as an expression over the source's usable name, not as a copy of the
        ' source's own definition.
        Me.Definition = item.UsableName.ToExpression(Me.Catalog)
        Me.Format = item.Format
        Me.GeographyType = CType(item, IBusinessItem).GeographyType
        Me.IsGeographyDimension = CType(item, IBusinessItem).IsGeographyDimension
        Me.GeographyLatitudeField = item.GeographyLatitudeField
        Me.GeographyLongitudeField = item.GeographyLongitudeField
        Me.MapAttribute = CType(item, IBusinessItem).MapAttribute
        Me.MapPath = CType(item, IBusinessItem).MapPath
        Me.HyperlinkMode = item.HyperlinkMode
        Me.Hyperlink = item.Hyperlink

        ''cogemos el max numero apartir de su contador
        Me.Name = Me.Catalog.AllItems.NextAvaliableName(Function(obj) obj.Name, item.Name)

        Me.UrlDocumentation = item.UrlDocumentation
        Me.Description = item.Description
        Me.ObjectNature = item.ObjectNature
        Me.LovEnabled = item.LovEnabled
        Me.LovPredicate = item.LovPredicate
        Me.AggregationFunction = item.AggregationFunction
        Me.DataType = item.DataType
        Me.BackgroundColor = item.BackgroundColor
        Me.FontProperties = item.FontProperties()
        ' This is the last value copied. LovOrderBy, LovOrderMode, Translations,
        ' GeographyIdFieldLinkToMapAttribute, Authorizations, Items, IdColumn, IdParentColumn,
        ' ConditionalFormatting, Documentation and ForbiddenTables are not taken from the source
        ' and keep their defaults.
        Me.OpenModalWindowOnCellDoubleClick = item.OpenModalWindowOnCellDoubleClick

    End Sub

#Region " ICatalogItem "

    <SDL(SdlProperty.AuthorizedProfiles, ReferencedItemType:=GetType(Profile))> Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalogItem.Authorizations

    <SDL(SdlProperty.Catalog, EsAvaibleInQueries:=False)>
    Public Property Catalog As ICatalog Implements ICommonCatalogItem.Catalog

    <SDL(SdlProperty.Childs)>
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalogItem.Items

#End Region

    ''' <summary>
    ''' Expresión matemática que lo define. Accesible mediante la interfaz <see cref="IFormulable"/>
    ''' </summary>
    <SDL(SdlProperty.Formulable)> Public Property Definition As IExpression Implements IFormulable.Definition

    <SDL(SdlProperty.Format)> Public Property Format As IFormat Implements ICommonBusinessItem.Format
    ''' <summary>
    '''     Indica si el tipo de dato de este elemento debe entenderse como 
    '''     latitud (lon/lat) o como un punto en un mapa (sin escala ni 
    '''     proyección).
    ''' </summary>
    ''' <remarks>
    '''     Al delimitar el elemento como latitud/longitud se obviará su uso 
    '''     como atributo del mapa.
    ''' </remarks>
    <SDL(SdlProperty.GeographyType)> Public Property GeographyType As GeographyType Implements IBusinessItem.GeographyType

    ''' <summary>
    ''' Consecutivo único. Accesible mediante la interfaz <see cref="IGuidable"/>
    ''' </summary>
    <SDL({SdlProperty.Guid, SdlProperty.HashMember})> Public Property Guid As String Implements IGuidable.Guid

    ''' <summary>
    ''' Propiedad que se emplea para devolver true si el elemento es un atributo de un mapa, esté seleccionado o no.
    ''' </summary>
    <SDL(SdlProperty.IsGeographyDimension)> Public Property IsGeographyDimension As Boolean Implements ICommonBusinessItem.IsGeographyDimension

    ''' <summary>
    ''' Nombre de la propiedad del mapa con la que se vincula el elemento
    ''' </summary>
    <SDL(SdlProperty.MapAttribute)> Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute
    ''' <summary>
    ''' Ruta de mapa
    ''' </summary>
    <SDL(SdlProperty.MapPath)> Public Property MapPath As String Implements ICommonBusinessItem.MapPath


    ''' <summary>Nombre del elemento de negocio.</summary>
    <SDL(SdlProperty.Name)>
    Public Property Name As String Implements ICommonBusinessItem.Name

    <SDL(SdlProperty.Orderby)> Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy

    Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate

    Public Property LovOrderMode As OrderMode Implements IBusinessItem.LovOrderMode


    Public Property GeographyLatitudeField As IExpression Implements IBusinessItem.GeographyLatitudeField
    Public Property GeographyLongitudeField As IExpression Implements IBusinessItem.GeographyLongitudeField
    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute

    ''' <summary>Vínculo a recurso externo.</summary>
    Public Property Hyperlink As IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode

    Public Property ConditionalFormatting As String

    <SDL(SdlProperty.BackgroundColor)> Public Property BackgroundColor As NamedColor Implements IColorable.BackgroundColor
    <SDL(SdlProperty.AggregationFunction)> Public Property AggregationFunction As AggregationTypes Implements ICommonQueryColumn.AggregationFunction

    ''' <summary>Tipo de dato asignado a este elemento.</summary>
    <SDL(SdlProperty.Datatype, EquivalenceMarker:="SystemType")> Public Property DataType As Type Implements ICommonBusinessItem.DataType

    ''' <summary>
    ''' Abrir la modal al pulsar dos veces sobre la celda de este business item. Util en Dashboards con Pivot tables asociadas.
    ''' </summary>
    <SDL(SdlProperty.OpenModalWindowOnCellDoubleClick)> Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick

    Public Property Translations As List(Of ITranslation) Implements ICommonBusinessItem.Translations

    Public Property Description As String Implements IDocumentable.Description
    Public Property ObjectNature As ObjectNature Implements ICommonBusinessItem.ObjectNature

    ''' <summary>
    ''' Podemos habilitar la consulta a la Lov desde el designer y sp_command_text
    ''' </summary>
    Public Property LovEnabled As Boolean? Implements IBusinessItem.LovEnabled
    Public Property FontProperties As IFontProperties Implements IBusinessItem.FontProperties


    Public Property UrlDocumentation As String Implements IDocumentable.UrlDocumentation

    ''' <summary>
    ''' The copy constructor leaves this Nothing, so a copy counts as documented only through its
    ''' descendants.
    ''' </summary>
    Public Property Documentation As String

    ''' <summary>Columna de la tabla que hace referencia a si mismo.</summary>
    <SDL(SdlProperty.Id)>
    Public Property IdColumn As IExpression Implements IAutoreferenced.IdColumn
    ''' <summary>Columna de la tabla que hace referencia a la columna Id, en la misma tabla.</summary>
    <SDL(SdlProperty.IdParent)>
    Public Property IdParentColumn As IExpression Implements IAutoreferenced.IdParentColumn
    Public Property ForbiddenTables As IEnumerable(Of String) Implements IBusinessItem.ForbiddenTables

    ''' <summary>
    ''' Establece el Catalog de este elemento de negocio.
    ''' </summary>
    ''' <param name="cat">Catalog que se asigna a este elemento.</param>
    Friend Sub SetCatalog(cat As ICommonCatalog)
        Me.Catalog = cat
        ' Definition stays Nothing after the default constructor, and then there is no expression
        ' to rebind.
        If Me.Definition IsNot Nothing Then
            Me.Definition.Catalog = cat
        End If
    End Sub


    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Me.Documentation
    End Function


    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Me.Documentation = text
    End Sub


    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' OrElse skips the walk over descendants when this item has its own text. Every descendant
        ' must implement IDocumentable, or the cast throws.
        Return Me.Documentation.IsNotNullOrEmpty OrElse Me.AllDescendants.Any(Function(item) CType(item, IDocumentable).IsDocumented())
    End Function

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentable.DocumentationItems
        ' Neither constructor sets Items, so it can be Nothing here. Children that are not
        ' IDocumentableTreeItem are left out.
        Return Me.Items.EmptyIfNull().OfType(Of IDocumentableTreeItem)
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentable.DocumentationParent

        Dim parent As IDocumentableTreeItemContainer
        ' The catalog is offered as a parent only when its documentation is configured.
        Dim catalogParent = If(Me.Catalog IsNot Nothing AndAlso Me.Catalog.IsDocumentationConfigured, Me.Catalog, Nothing)

        ' The dashboard is checked before the catalog, so an item that has both is placed in the
        ' dashboard's tree.
        If Me.Dashboard IsNot Nothing Then
            If Me Is (Me.Dashboard.UserBusinessItems) Then
                parent = catalogParent
            Else
                parent = Me.Dashboard.UserBusinessItemsContainer.FindParentOf(Of IBusinessItem)(Me)
            End If
        ElseIf Me.Catalog IsNot Nothing Then
            ' Looks the item up in the catalog's item tree. When no item contains it, the catalog
            ' becomes its parent, but only if the catalog's documentation is configured; otherwise
            ' the parent is Nothing.
            parent = CType(Me.Catalog, IContainer(Of IBusinessItem)).FindParentOf(Of IBusinessItem)(Me).IfIsNull(Of IContainer(Of IBusinessItem))(CType(catalogParent, IContainer(Of IBusinessItem)))
        Else
            parent = Nothing
        End If

        Return parent

    End Function

End Class
