' Adapts a cube into a catalog. The constructor takes the cube's full join query, source catalog
' name and connection. It turns each atomic query into a table that points back to this catalog,
' and each cube item into a business item. Most interface members are plain settable properties,
' and the documentation members throw NotImplementedException. The current user falls back to one
' derived from the local authentication mode when none has been assigned.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Priority_3)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
    Public Property DataSource As IDataSource Implements ICatalog.DataSource
    Public Property Dialect As SqlDialect Implements ICatalog.Dialect
    Public Property Guid As String Implements ICatalog.Guid
    Public Property Name As String Implements ICatalog.Name
    Public Property Tables As List(Of ITable) Implements ICatalog.Tables
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations
    Public Property Joins As List(Of IJoin) Implements ICatalog.Joins
    ''' <summary>
    ''' Starts as FilterType.Input, and nothing in the constructor changes it.
    ''' </summary>
    Public Property DefaultFilterTypeForColumns As FilterType = FilterType.Input Implements ICatalog.DefaultFilterTypeForColumns
    Public Property TableFilter As String Implements ICatalog.TableFilter
    Public Property DefaultLanguage As Languages Implements ICatalog.DefaultLanguage
    Public Property SecondaryLanguages() As IEnumerable(Of Languages) Implements ICatalog.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements ICatalog.Parameters
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICatalog.OnParametersUpdated
    End Sub
    Public Sub WriteDocumentation(text As String) Implements ICatalog.WriteDocumentation
        Throw New NotImplementedException()
    End Sub

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        Throw New NotImplementedException()
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        Throw New NotImplementedException()
    End Function

    Public Function IsDocumented() As Boolean Implements IDocumentableTreeItem.IsDocumented
        Throw New NotImplementedException()
    End Function

    Public Function ReadDocumentation() As String Implements IDocumentableTreeItem.ReadDocumentation
        Throw New NotImplementedException()
    End Function

    Public Property DocumentationUrl As Uri Implements ICatalog.DocumentationUrl
    Public Property DocumentationLocation As IDirectoryLocation Implements ICatalog.DocumentationLocation
    Public Property ServerEndpoints As ServerEndpoints Implements ICatalog.ServerEndpoints
    Public Property ConnectionMode As ConnectionMode = ConnectionMode.Default Implements ICatalog.ConnectionMode
    Public Property CustomConnection As IDataSource Implements ICatalog.CustomConnection
    Public Property MakeDirectConnection As Boolean Implements ICatalog.MakeDirectConnection
    ''' <summary>
    ''' Starts as Windows, and the User getter reads its user whenever no user has been assigned.
    ''' </summary>
    Public Property LocalAuthenticationMode As CronoAuthenticationMode = CronoAuthenticationMode.Windows Implements ICatalog.LocalAuthenticationMode
    Public Property ApiEnabled As Boolean Implements ICatalog.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements ICatalog.ApiResourceRoot
    Public Property Routines As IEnumerable(Of Routine) Implements ICatalog.Routines


    Sub New(cube As Cube)


        ' FullJoinQuery must be set before Items are built, because each CubeBusinessItem looks up
        ' its column by alias in this query.
        Me.FullJoinQuery = cube.FullJoinQuery
        Me.Name = cube.SourceCatalog.Name
        Me.DataSource = cube.Connection
        ' Tables are built before Items as well, because a business item in a single-table catalog
        ' takes the only table's alias.
        Me.Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
        ' ToList builds the items now, so an unknown cube column throws from this constructor
        ' rather than on first enumeration.
        Me.Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList

        ' Runs last, once name, data source, tables and items are all populated.
        Me.InitializeCatalog

    End Sub

#Region "Miembros de ICommonCatalog"

    Public Property User As AuthenticatedUser Implements ICommonCatalog.User
        Get
            ' An explicitly set user wins, and assigning Nothing restores the fallback to the
            ' local authentication mode's user.
            Return If(_User, LocalAuthenticationMode.User)
        End Get
        Set(value As AuthenticatedUser)
            _User = value
        End Set
    End Property
    ''' <summary>
    ''' Has no initializer, so Views stays Nothing until assigned.
    ''' </summary>
    Property Views As IEnumerable(Of CatalogView) Implements ICommonCatalog.Views

#End Region

End Class
