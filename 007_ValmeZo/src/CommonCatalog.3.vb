Imports Sydadex.Sql
''' <summary>
''' Catalog metadata: data source, tables, joins and snowflakes, the business items built on
''' them, and language, parameter and dialect settings.
''' </summary>
Public Class CommonCatalog
    Implements ICommonCatalog
    Implements IInitialize

#Region "Misc Functions"
    ''' <summary>
    ''' Deserializar un catálogo.
    ''' </summary>
    ''' <history>
    '''   07/01/2010 Guardamos autormáticamente la aplicación a la que esta asociado el catálogo
    '''   En el inicializado del catalogo a iniciamos los loadscript
    ''' </history>
    Public Sub Initialize() Implements IInitialize.Initialize
        ' Runs before the Parameters default below, so InitializeCatalog sees Parameters
        ' exactly as deserialized, possibly Nothing.
        Me.InitializeCatalog
        ' After Initialize, Parameters is never Nothing; an empty array means the catalog has
        ' no parameters.
        If Parameters Is Nothing Then Parameters = New Parameter() {}
    End Sub

    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements IParameterCatalog.OnParametersUpdated
        '**No es necesaria sobreescribir esta funcion
        '**Utilizada cuando el catalogo hereda de un instance y
        '**es necesario recalcular el instance para contemplar como se han actualizado los parametros
        '**Ex: catálogos de entidad, cuando se cambia un parámetro es necesario recalcular el instance
    End Sub

#End Region 'Misc Functions

#Region " Properties (Data) "
    Public Property DefaultFilterTypeForColumns As FilterType Implements ICommonCatalog.DefaultFilterTypeForColumns
    Public Property Name As String Implements ICommonCatalog.Name
    Public Property Guid As String Implements ICommonCatalog.Guid
    Public Property DataSource As IDataSource Implements ICommonCatalog.DataSource
    Public Property Tables As List(Of ITable) Implements ICommonCatalog.Tables
    Public Property Snowflakes As IEnumerable(Of ISnowflake) Implements ICommonCatalog.Snowflakes
    Public Property Joins As List(Of IJoin) Implements ICommonCatalog.Joins
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonCatalog.Authorizations
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICommonCatalog.Items
    Public Property TableFilter As String Implements ICommonCatalog.TableFilter
    Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
    Public Property Dialect As SqlDialect Implements ICommonCatalog.Dialect
    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
#End Region 'Properties (Data)
End Class
