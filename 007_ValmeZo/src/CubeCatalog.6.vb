' Presents a cube as a catalog. The constructor first fixes defaults for filter type, connection
' mode and Windows authentication, then copies the cube's full-join query, source catalog name and
' connection. Each atomic query becomes a table and each cube item becomes a business item, and
' both receive this catalog. InitializeCatalog runs last, once tables and items exist. Most
' members are plain interface properties, and User falls back to the authentication mode's user
' when none has been set.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.FourthPass)>
Partial Public Class CubeCatalog
	Implements ICommonCatalog

       Public Sub New(cube As Cube)

           Me.DefaultFilterTypeForColumns = FilterType.AlwaysVisible
           Me.ConnectionMode = ConnectionMode.Default
           Me.LocalAuthenticationMode = SydadexAuthenticationMode.Windows

           ' FullJoinQuery must be set before Items are built, because each business item looks up
           ' its column there.
           Me.FullJoinQuery = cube.FullJoinQuery
           Me.Name = cube.SourceCatalog.Name
           Me.DataSource = cube.Connection
           ' Tables must be filled before the next line, because every CubeBusinessItem reads this
           ' catalog's Tables to qualify its column with a table alias.
           Me.Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of Sql.ITable).ToList
           Me.Items = cube.CubeItems.Select(Function(cubeItem As ICubeItem) New CubeBusinessItem(Me, cubeItem)).ToList

           Me.InitializeCatalog

       End Sub

       Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
       Public Property DataSource As IDataSource Implements ICatalog.DataSource
       Public Property Dialect As SqlDialect Implements ICatalog.Dialect
       Public Property Guid As String Implements ICatalog.Guid
       Public Property Name As String Implements ICatalog.Name
	Public Property Tables As List(Of ITable) Implements ICatalog.Tables
	Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations
	Public Property Joins As List(Of IJoin) Implements ICatalog.Joins
	Public Property DefaultFilterTypeForColumns As FilterType Implements ICatalog.DefaultFilterTypeForColumns
	Public Property TableFilter As String Implements ICatalog.TableFilter
	Public Property DefaultLanguage As Languages Implements ICatalog.DefaultLanguage
	Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICatalog.SecondaryLanguages
       Public Property Parameters As IEnumerable(Of Parameter) Implements ICatalog.Parameters
       Public Property DocumentationUrl As Uri Implements ICatalog.DocumentationUrl
       Public Property DocumentationLocation As IDirectoryLocation Implements ICatalog.DocumentationLocation
       Public Property ServerEndpoints As ServerEndpoints Implements ICatalog.ServerEndpoints

       Public Property ConnectionMode As ConnectionMode Implements ICatalog.ConnectionMode
       Public Property CustomConnection As IDataSource Implements ICatalog.CustomConnection
       Public Property MakeDirectConnection As Boolean Implements ICatalog.MakeDirectConnection
       Public Property LocalAuthenticationMode As SydadexAuthenticationMode Implements ICatalog.LocalAuthenticationMode
       Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
       Public Property ApiResourceRoot As IApiResource Implements ICatalog.ApiResourceRoot

       Public Property Routines As IEnumerable(Of Routine) Implements ICatalog.Routines


       ''' <summary>
       ''' Deliberately empty, so parameter updates have no effect on this catalog.
       ''' </summary>
       Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICatalog.OnParametersUpdated

       End Sub

       Public Property User As AuthenticatedUser
           Get
               ' An explicitly assigned user wins; while _User is Nothing, the user comes from the
               ' current LocalAuthenticationMode, which the constructor sets to Windows.
               Return If(_User, Me.LocalAuthenticationMode.User)
           End Get
           Set(value As AuthenticatedUser)
               _User = value
           End Set
       End Property

       Public Property Views As IEnumerable(Of CatalogViewBase) Implements IFreeTextCatalog.Views

   End Class
