' Builds a catalog from a cube by copying the cube's full join query, connection and source
' catalog name, then making a table from each atomic query and a business item from each cube
' item. Tables must be built before items, because each business item reads the catalog's table
' count and full join query while it is constructed. InitializeCatalog runs only after everything
' else has been set. Most remaining interface properties are plain storage with no logic of their
' own.
Imports Sydadex.Language
Imports Sydadex.Sql
Imports ValmeZo.Language

<SerializationPriority(SerializationPriorities.High)> _
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Sub New(cube As Cube)
        ' These defaults are set first. The Windows authentication mode is what the User property
        ' falls back on when no user is assigned.
        Me.DefaultFilterTypeForColumns = FilterType.NoDefinido
        Me.ConnectionMode = ConnectionMode.Default
        Me.LocalAuthenticationMode = SydadexAuthenticationMode.Windows
        Me.FullJoinQuery = cube.FullJoinQuery
        Me.Name = cube.SourceCatalog.Name
        Me.DataSource = cube.Connection
        ' Each table gets this catalog as its owner and is cast to ITable so the result fits the
        ' Tables list.
        Me.Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
        ' This must follow the Tables assignment, since a one-table cube qualifies item
        ' definitions with that table's alias.
        Me.Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList

        ' Runs last so that initialization sees the tables, items and connection already in place.
        Me.InitializeCatalog()
    End Sub

    Public Property Items As IEnumerable(Of IBusinessItem) Implements IContainer(Of IBusinessItem).Items

    Public Property DataSource As IDataSource Implements ISqlConnectionParameters.DataSource
    Public Property Dialect As SqlDialect Implements ISqlConnectionParameters.Dialect
    Public Property Guid As String Implements ICatalog.Guid
    Public Property Name As String Implements IAlias.Name

    Public Property Tables As List(Of ITable) Implements IDataBase.Tables
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations

    Public Property Joins As List(Of IJoin) Implements IDataBase.Joins

    Public Property DefaultFilterTypeForColumns As FilterType Implements ICatalog.DefaultFilterTypeForColumns

    Public Property TableFilter As String Implements IDataParameters.TableFilter

    Public Property DefaultLanguage As Languages Implements ICatalog.DefaultLanguage

    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICatalog.SecondaryLanguages

    Public Property Parameters As IEnumerable(Of Parameter) Implements IParametrizable.Parameters

    ''' <summary>
    ''' Nothing in this catalog reacts to parameter changes, so the notification is ignored.
    ''' </summary>
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements IParametrizable.OnParametersUpdated
        'Nothing to do
    End Sub

    Public Property DocumentationUrl As Uri Implements ICatalog.DocumentationUrl

    Public Property DocumentationLocation As IDirectoryLocation Implements ICatalog.DocumentationLocation

    Public Property ServerEndpoints As ServerEndpoints Implements ICatalog.ServerEndpoints

    Public Property ConnectionMode As ConnectionMode Implements ICatalog.ConnectionMode

    Public Property CustomConnection As IDataSource Implements ICatalog.CustomConnection

    Public Property MakeDirectConnection As Boolean Implements ICatalog.MakeDirectConnection

    Public Property LocalAuthenticationMode As SydadexAuthenticationMode Implements ICatalog.LocalAuthenticationMode

    Public Property ApiEnabled As Boolean Implements IApiResource.Enabled
    Public Property ApiResourceRoot As IApiResource Implements ICatalog.ApiResourceRoot
    Public Property Routines As IEnumerable(Of Routine) Implements ICatalog.Routines

    Public Property User As AuthenticatedUser Implements ICatalog.User
        Get
            ' An explicitly set user wins. Otherwise the user comes from the local authentication
            ' mode, which is Windows unless it is changed after construction.
            Return If(_User, LocalAuthenticationMode.User())
        End Get
        Set(ByVal value As AuthenticatedUser)
            _User = value
        End Set
    End Property
End Class
