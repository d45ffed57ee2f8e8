' Adapts a cube into a catalog. The constructor copies the cube's query, name and connection,
' wraps each atomic query as a table and each cube item as a business item, then calls
' InitializeCatalog. The other properties are plain settable catalog settings, a few with
' defaults. User falls back to the local authentication mode when no user has been assigned.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog
    Sub New(cube As Cube)
        ' FullJoinQuery must be set before Items is built, because each CubeBusinessItem resolves
        ' its columns against it.
        FullJoinQuery = cube.FullJoinQuery
        Name = cube.SourceCatalog.Name
        DataSource = cube.Connection
        ' Tables are created before Items because CubeBusinessItem reads catalog.Tables, for
        ' example to pick the single-table alias; each table also gets this catalog as its owner.
        Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
        Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList
        ' Runs last, once tables and items are filled.
        InitializeCatalog()
    End Sub
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
    Public Property DataSource As IDataSource Implements ICatalog.DataSource
    Public Property Dialect As SqlDialect Implements ICatalog.Dialect
    Public Property Guid As String Implements ICatalog.Guid
    Public Property Name As String Implements ICatalog.Name
    Public Property Tables As List(Of ITable) Implements ICatalog.Tables
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations
    Public Property Joins As List(Of IJoin) Implements ICatalog.Joins
    ''' <summary>
    ''' Column filters default to the Contiene filter type unless set otherwise.
    ''' </summary>
    Public Property DefaultFilterTypeForColumns As FilterType = FilterType.Contiene Implements ICatalog.DefaultFilterTypeForColumns
    Public Property TableFilter As String Implements ICatalog.TableFilter
    Public Property DefaultLanguage As Language.Languages Implements ICommonCatalog.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Language.Languages) Implements ICommonCatalog.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
    Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation
    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
    Public Property ConnectionMode As ConnectionMode = ConnectionMode.Default Implements ICommonCatalog.ConnectionMode
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
    ''' <summary>
    ''' Local authentication defaults to Windows, and the User getter takes its fallback user from
    ''' this mode.
    ''' </summary>
    Public Property LocalAuthenticationMode As SydadexAuthenticationMode = SydadexAuthenticationMode.Windows Implements ICommonCatalog.LocalAuthenticationMode
    Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot
    Public Property Routines As IEnumerable(Of Routine) Implements ICatalog.Routines
    ''' <summary>
    ''' Accepts parameter updates without acting on them.
    ''' </summary>
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated
    End Sub
    Public Property User As AuthenticatedUser Implements ICommonCatalog.User
        Get
            ' An assigned user takes precedence; assigning Nothing restores the fallback to the
            ' authentication mode's user.
            If _User IsNot Nothing Then Return _User
            Return LocalAuthenticationMode.User
        End Get
        Set(value As AuthenticatedUser)
            _User = value
        End Set
    End Property
End Class
