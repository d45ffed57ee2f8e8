' Represents the shared metadata of a business item: its definition expression, owning catalog,
' list-of-values settings, geography and map links, display formatting, authorizations and
' translations. Nearly all of it is auto-properties that implement the item interfaces directly.
' Initialize turns a name dictionary keyed by language text into Translation objects. Child items
' in Items form a hierarchy of items.
Imports Sydadex.Sql
''' <summary>
''' Reune las propiedades comunes a diversos objetos relacionados con la definición de metadatos.
''' </summary>
''' <remarks>La clase <see cref="CommonBusinessItem"/> ofrece capacidades de traducción para que
''' la aplicación defina la traducción más adecuada de cada metadato en función
''' de la preferencia del usuario que va a utilizar esta información.</remarks>
''' <history>
''' 24-10-05 Incorporación de objetos BusinessItem
''' </history>
<SerializationPriority(SerializationPriorities.BusinessItem)>
Public Class CommonBusinessItem
    Implements ICommonBusinessItem
    Implements IInitialize

#Region " Misc Functions "
    ''' <summary>
    ''' Runs only when NameDictionary has entries. It builds one Translation per key and then
    ''' replaces Translations as a whole, so any existing translations are dropped rather than
    ''' merged.
    ''' </summary>
    Public Overridable Sub Initialize() Implements IInitialize.Initialize
        If NameDictionary.IsNotNullOrEmpty() Then
            Dim newTranslations As New List(Of ITranslation)
            For Each language In NameDictionary.Keys
                ' Each key is parsed into a Languages value. Each translation gets a hash from
                ' TranslationHash of this item as it stands now, and the current time.
                newTranslations.Add(New Translation With {.Translate = NameDictionary(language), .Language = language.ToEnum(Of Languages), .Hash = Me.TranslationHash(), .Date = Date.Now})
            Next
            ' Clearing the dictionary makes a second call to Initialize do nothing, so
            ' translations are not rebuilt over themselves.
            NameDictionary = Nothing
            Translations = newTranslations
        End If
    End Sub
#End Region 'Misc Functions
    ''' <summary>
    ''' Returns Name unchanged, so an unnamed item yields Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

#Region " Properties (Data) "
    ''' <summary>
    ''' Kept out of serialization, so names reach the output only through Translations after
    ''' Initialize has run.
    ''' </summary>
    <DoNotSerialize()>
    Public Overridable Property NameDictionary As StringDictionary(Of String) Implements ITranslatableObject.NameDictionary
    Public Overridable Property Translations As List(Of ITranslation) Implements ITranslatableObject.Translations
    Public Overridable Property LovEnabled As Boolean? Implements ICommonBusinessItem.LovEnabled
    Public Property LovOrderBy As IExpression Implements ICommonBusinessItem.LovOrderBy
    Public Overridable Property Name As String Implements INameable.Name
    Public Property Format As String Implements ICommonBusinessItem.Format
    Public Overridable Property Definition As IExpression Implements IBusinessItem.Definition
    Public Overridable Property Catalog As ICatalog Implements IBusinessItem.Catalog
    Public Property IsGeographyDimension As Boolean Implements IBusinessItem.IsGeographyDimension
    ''' <summary>
    ''' Declared Private but still implementing the interface member, so it can be read or set only
    ''' through IBusinessItem.
    ''' </summary>
    Private Property GeographyType As GeographyType Implements IBusinessItem.GeographyType
    Public Property GeographyLatitudeField As IExpression Implements IBusinessItem.GeographyLatitudeField
    Public Property GeographyLongitudeField As IExpression Implements IBusinessItem.GeographyLongitudeField
    Public Property MapPath As String Implements ICommonBusinessItem.MapPath
    Public Property MapAttribute As String Implements ICommonBusinessItem.MapAttribute
    Public Property GeographyIdFieldLinkToMapAttribute As IExpression Implements ICommonBusinessItem.GeographyIdFieldLinkToMapAttribute
    Public Property IsHyperlink As Boolean Implements ICommonBusinessItem.IsHyperlink
    Public Property IsImage As Boolean Implements ICommonBusinessItem.IsImage
    Public Property Guid As String Implements INameable.Guid
    Public Property Description As String Implements INameable.Description
    ''' <summary>
    ''' Starts as ObjectNature.Default and is exposed through ICoreObject.AdHoc.
    ''' </summary>
    Public Overridable Property ObjectNature As ObjectNature = Common.ObjectNature.Default Implements ICoreObject.AdHoc
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICoreObject.Authorizations
    ''' <summary>
    ''' Holds child items. CubeBusinessItem fills this recursively from cube subitems.
    ''' </summary>
    Public Overridable Property Items As IEnumerable(Of IBusinessItem) Implements IBusinessItem.Items
    Public Property LovPredicate As IExpression Implements ICommonBusinessItem.LovPredicate
    ''' <summary>
    ''' List-of-values ordering is ascending unless set otherwise.
    ''' </summary>
    Public Property LovOrderMode As OrderMode = OrderMode.Asc Implements ICommonBusinessItem.LovOrderMode
    Public Property Hyperlink As IExpression Implements ICommonBusinessItem.Hyperlink
    Public Property HyperlinkMode As HyperlinkMode Implements ICommonBusinessItem.HyperlinkMode
    Public Property ConditionalFormatting As String Implements ICommonBusinessItem.ConditionalFormatting
    Public Property BackgroundColor As NamedColor Implements ICommonBusinessItem.BackgroundColor
    Public Property AggregationFunction As AggregationTypes Implements ICommonBusinessItem.AggregationFunction
    Public Property DataType As Type Implements ICommonBusinessItem.DataType
    Public Property OpenModalWindowOnCellDoubleClick As Boolean Implements ICommonBusinessItem.OpenModalWindowOnCellDoubleClick
    Public Property FontProperties As IFontProperties Implements ICommonBusinessItem.FontProperties
    Public Property UrlDocumentation As String Implements ICommonBusinessItem.UrlDocumentation
#End Region 'Properties (Data)

End Class
