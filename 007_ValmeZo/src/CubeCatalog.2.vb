' Builds the logical catalog for a cube. The constructor takes the cube's full join query, the
' source catalog name and the connection. It wraps each atomic query as a CubeTable that points
' back at this catalog, and then wraps each cube item as a CubeBusinessItem. The order matters:
' CubeBusinessItem reads FullJoinQuery and Tables from the catalog while it is being constructed,
' so both must be set before Items. Most other members are settable state required by
' ICommonCatalog and ICatalog, plus a User property that falls back to the local authentication
' mode.
Imports Sydadex.Sql

''' <summary>
''' Modelo Lógico del Catálogo a partir de un Cubo
''' </summary>
<SerializationPriority(SerializationPriorities.Catalog)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Public Sub New(cube As Cube)
        FullJoinQuery = cube.FullJoinQuery()
        Name = cube.SourceCatalog.Name
        DataSource = cube.Connection
        ' Tables must be filled before Items, because each CubeBusinessItem counts them to choose
        ' between a single-table alias and a per-column one. Catalog is assigned through the
        ' object initializer, which runs after CubeTable's constructor returns.
        Tables = cube.AtomicQueries().Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable)().ToList()
        Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList()
        ' Runs only after Tables and Items are both populated, so it sees the finished lists.
        Me.InitializeCatalog()
    End Sub

    ''' <summary>
    ''' The cube's atomic queries joined in one query; each CubeBusinessItem finds its column in it.
    ''' </summary>
    Public Property FullJoinQuery As ICronoConsulta

    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
    ''' <summary>
    ''' ConnectionMode starts at Default and LocalAuthenticationMode at Windows.
    ''' LocalAuthenticationMode also decides which user User returns when none has been set.
    ''' </summary>
    Public Property ConnectionMode As ConnectionMode = Common.ConnectionMode.Default Implements ICommonCatalog.ConnectionMode
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
    Public Property LocalAuthenticationMode As SydadexAuthenticationMode = SydadexAuthenticationMode.Windows Implements ICommonCatalog.LocalAuthenticationMode
    Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot
    Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines

    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated
    End Sub

    ''' <summary>
    ''' Indica si el warning message debe ser mostrado
    ''' </summary>
    Public Property ShowWarningMessage As Boolean Implements ICommonCatalog.ShowWarningMessage
    ''' <summary>
    ''' Mensaje que aparecerá en forma de WARNING en la pantalla de login
    ''' </summary>
    Public Property WarningMessage As ApplicationMessageDefinition Implements ICommonCatalog.WarningMessage

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Throw New NotImplementedException
    End Sub

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        Throw New NotImplementedException
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        Throw New NotImplementedException
    End Function

    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        Throw New NotImplementedException
    End Function

    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Usuario en curso para el catálogo. Por defecto, se utiliza la tabla de usuarios del Modo Local.
    ''' </summary>
    Private _User As AuthenticatedUser
    ''' <summary>
    ''' Returns the explicitly set user when there is one. Otherwise it calls
    ''' LocalAuthenticationMode.User() on every read, so the fallback is not cached and assigning
    ''' Nothing brings it back.
    ''' </summary>
    Public Property User As AuthenticatedUser Implements ICommonCatalog.User
        Get
            If _User IsNot Nothing Then
                Return _User
            End If
            Return LocalAuthenticationMode.User()
        End Get
        Set(value As AuthenticatedUser)
            _User = value
        End Set
    End Property

    Public Property Views As IEnumerable(Of CatalogViewBase) Implements ICommonCatalog.Views

    Property DataSource As IDataSource Implements ICatalog.DataSource
    Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items

    Property Dialect As SqlDialect Implements ICatalog.Dialect
    Property Guid As String Implements ICatalog.Guid
    Property Name As String Implements ICatalog.Name
    Property Tables As List(Of ITable) Implements ICatalog.Tables

    Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations
    Property Joins As List(Of IJoin) Implements ICatalog.Joins
    ''' <summary>
    ''' Unless set otherwise, columns use the USE_FIRST_TABLE_ALIAS filter type.
    ''' </summary>
    Property DefaultFilterTypeForColumns As FilterType = FilterType.USE_FIRST_TABLE_ALIAS Implements ICommonCatalog.DefaultFilterTypeForColumns

    Property TableFilter As String Implements ICommonCatalog.TableFilter
    Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage
    Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages
    Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
    Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
    Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation

End Class
