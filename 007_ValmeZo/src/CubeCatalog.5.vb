' Adapts a cube into a catalog so it can be used through the common catalog interface. The
' constructor sets fixed defaults: like-filtering for columns, the default connection mode and
' Windows local authentication. It then copies the cube's full join query, source catalog name and
' connection. After that it builds one table per atomic query and one business item per cube item,
' and finally initializes the catalog. The remaining members are plain interface properties.
Imports Sydadex.Sql
Imports System.Xml.Serialization

<SerializationPriority(SerializationPriorities.Cube)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Public Sub New(cube As ValmeZo.Cube)

        Me.DefaultFilterTypeForColumns = FilterType.Like
        Me.ConnectionMode = Common.ConnectionMode.Default
        Me.LocalAuthenticationMode = CronoAuthenticationMode.Windows


        Me.FullJoinQuery = cube.FullJoinQuery
        ' The name comes from the cube's source catalog, not from the cube itself.
        Me.Name = cube.SourceCatalog.Name
        Me.DataSource = cube.Connection
        ' Each table gets this catalog as its owner so it can refer back to it.
        Me.Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).ToList(Of Sql.ITable)
        ' Items must be built after FullJoinQuery and Tables are set, because each
        ' CubeBusinessItem reads both from this catalog to find its column and table alias.
        Me.Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList
        ' Called last so it sees the tables and items already assigned.
        Me.InitializeCatalog()
    End Sub


    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
    Public Property DataSource As Sydadex.Sql.IDataSource Implements ICommonCatalog.DataSource
    Public Property Dialect As SqlDialect Implements ICommonCatalog.Dialect
    Public Property Guid As String Implements ICatalog.Guid
    Public Property Name As String Implements ICatalog.Name
    Public Property Tables As List(Of Sql.ITable) Implements ICommonCatalog.Tables
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonCatalog.Authorizations
    Public Property Joins As List(Of Sql.IJoin) Implements ICommonCatalog.Joins
    Public Property DefaultFilterTypeForColumns As FilterType Implements ICommonCatalog.DefaultFilterTypeForColumns
    Public Property TableFilter As String Implements ICommonCatalog.TableFilter

    Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
    Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation
    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
    Public Property ConnectionMode As ConnectionMode Implements ICommonCatalog.ConnectionMode
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated

    End Sub
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
    Public Property LocalAuthenticationMode As CronoAuthenticationMode Implements ICommonCatalog.LocalAuthenticationMode

    Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot


    Public Property User As AuthenticatedUser Implements ICatalog.User
    Public Property Routines As IEnumerable(Of Sql.Routine) Implements ICommonCatalog.Routines
    Public Property Views As IEnumerable(Of CatalogViewBase) Implements ICommonCatalog.Views

End Class
