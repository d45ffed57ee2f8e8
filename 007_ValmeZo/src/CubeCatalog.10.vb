Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.DataSource)>
Partial Public Class CubeCatalog
	Implements ICommonCatalog

    ''' <summary>
    ''' Builds the catalog from a cube. Order matters: FullJoinQuery and Tables must be set before
    ''' Items, because each CubeBusinessItem reads both.
    ''' </summary>
    Public Sub New(cube As Cube)
		' Defaults for a cube catalog: hash filters, default connection mode and Windows
		' authentication. Callers can change them after construction.
		Me.DefaultFilterTypeForColumns = FilterType.HashFilter

		Me.ConnectionMode = ConnectionMode.Default

		Me.LocalAuthenticationMode = SydadexAuthenticationMode.Windows

		Dim cjq = cube.FullJoinQuery()
		' Must be assigned before Items are built, since each item with an expression looks up its
		' column here.
		Me.FullJoinQuery = cjq

		Name = cube.SourceCatalog.Name

		DataSource = cube.Connection

		' One CubeTable per atomic query. The table count decides how item definitions are
		' written, so this must come before Items.
		Tables = cube.AtomicQueries().Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList

		' DirectCast throws if any cube item is not a CubeItem.
		Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, DirectCast(cubeItem, CubeItem))).ToList

		' Runs last, once Tables and Items are filled.
		Me.InitializeCatalog()
	End Sub

    ''' <summary>Data source. It contains connection information.</summary>
    Public Property DataSource As IDataSource Implements ICatalog.DataSource

    Public Property Dialect As SqlDialect Implements IHasSqlDialect.Dialect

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
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICatalog.OnParametersUpdated

    End Sub

    ''' <summary>URL to the documentation file hosted in some server. This URL is accesed by this Uri.</summary>
    Public Property DocumentationUrl As System.Uri Implements ICommonCatalog.DocumentationUrl

	''' <summary>Directory in the file system that contains the documentation of the catalog.<br/>
	''' If null, no documentation is provided.</summary>
	Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation

	''' <summary>List of URLs to reach LogUnify servers</summary>
	Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints

    ''' <summary>Indicates whether the catalog will use a connection coming from this catalog information or a customConnection provided or defined by the runtime.</summary>
    Public Property ConnectionMode As ConnectionMode Implements ICommonCatalog.ConnectionMode

    ''' <summary>If a custom connection is to be used, it must be defined here.</summary>
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection

    ''' <summary>Indicates whether when a user requests data a SELECT statemente to the catalog should be compiled and sent to the SQL engine.</summary>
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection

	''' <summary>Indicates the used authentication mode to access the catalog, whether is Windows,
	''' UsernamePassword or a Certificate. Local means only
	''' authentication on the local server, without involving other machines.</summary>
	Public Property LocalAuthenticationMode As SydadexAuthenticationMode Implements ICommonCatalog.LocalAuthenticationMode

	Public Property ApiEnabled As Boolean Implements IApiEnabledCatalog.ApiEnabled
	Public Property ApiResourceRoot As IApiResource Implements IApiEnabledCatalog.ApiResourceRoot

	''' <summary>Lista de rutinas, stored procedures, asociados a este catálogo.</summary>
	Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines

	''' <summary>Usuario autenticado. Cuando esta propiedad tiene valor, Catalog
	''' no usará el contexto OperationContext para averiguar el valor del usuario.
	''' Es imprescindible asignar aquí
	''' un usuario si este catálogo se usa con un API servidor LogUnify.</summary>
	''' <remarks>Si no hay valor, el catálog
	''' intentará determinar recuperar el usuario del objeto OperationContext.</remarks>
	Public Property User As AuthenticatedUser
		Get
			' An assigned user always wins. Otherwise the user comes from LocalAuthenticationMode
			' on every read and is not stored in _User.
			If _User IsNot Nothing Then
				Return _User
			Else
				Return LocalAuthenticationMode.User()
			End If
		End Get
		Set(value As AuthenticatedUser)
			' Assigning Nothing brings back the LocalAuthenticationMode fallback.
			_User = value
		End Set
	End Property

    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
End Class
