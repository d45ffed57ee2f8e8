' Wraps a cube as a catalog. The constructor sets connection and filter defaults, copies the
' cube's join query, connection and source catalog name, and then turns atomic queries into tables
' and cube items into business items. Each business item reads FullJoinQuery and Tables from this
' catalog while it is built, so those two must be assigned before Items. The User property falls
' back to the local authentication mode when no user has been assigned.
Imports Sydadex.Sql

<Sydadex.Sql.SerializationPriorityAttribute(Sydadex.Sql.SerializationPriorities.MiddleObjectLoad)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Public Sub New(cube As Cube)

        Me.DefaultFilterTypeForColumns = FilterType.AutoCompleteWithServerSide
        Me.ConnectionMode = ConnectionMode.Default
        Me.LocalAuthenticationMode = SydadexAuthenticationMode.Windows

        Me.FullJoinQuery = cube.FullJoinQuery
        Me.Name = cube.SourceCatalog.Name
        Me.DataSource = cube.Connection
        ' Each table is given a back reference to this catalog. ToList materialises the list that
        ' CubeBusinessItem counts and, when there is exactly one table, reads through Single.
        Me.Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
        ' Items are built last among the assignments because each CubeBusinessItem constructor
        ' looks up columns in FullJoinQuery and aliases in Tables. Built earlier, they would find
        ' those properties unset.
        Me.Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList()

        Me.InitializeCatalog()

    End Sub

    Public Property Items As IEnumerable(Of IBusinessItem)
    Public Property DataSource As IDataSource Implements ISydadexObject.DataSource
    Public Property Dialect As SqlDialect Implements IHasDialect.Dialect
    Public Property Guid As String Implements IIdentifiable.Guid
    Public Property Name As String Implements INameable.Name
    Public Property Tables As List(Of ITable) Implements ISchema.Tables
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements IAuthorizable.Authorizations
    Public Property Joins As List(Of IJoin) Implements ISchema.Joins
    Public Property DefaultFilterTypeForColumns As FilterType Implements IHasDefaultFilterTypeForColumns.DefaultFilterTypeForColumns
    Public Property TableFilter As String Implements IFilerableTables.TableFilter
    Public Property DefaultLanguage As Languages Implements ILanguagable.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ILanguagable.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements IParametrizable.Parameters
    Public Property DocumentationUrl As Uri Implements ICatalog.DocumentationUrl
    Public Property DocumentationLocation As IDirectoryLocation Implements IDocumentableTreeItemContainer.DocumentationLocation
    Public Property ServerEndpoints As ServerEndpoints Implements IServerized.ServerEndpoints
    Public Property ConnectionMode As ConnectionMode Implements IConnectionModable.ConnectionMode
    Public Property CustomConnection As IDataSource Implements IConnectionModable.CustomConnection
    Public Property MakeDirectConnection As Boolean Implements IConnectionModable.MakeDirectConnection
    ''' <summary>
    ''' This is not part of any interface here. It is the source the User getter falls back to, and
    ''' the constructor sets it to Windows.
    ''' </summary>
    Public Property LocalAuthenticationMode As SydadexAuthenticationMode
    Public Property ApiEnabled As Boolean Implements IServiceProvider.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements IServiceProvider.ApiResourceRoot
    Public Property Routines As IEnumerable(Of Routine) Implements ICatalog.Routines

    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements IParametrizable.OnParametersUpdated

    End Sub

#Disable Warning BC40000 ' Type or member is obsolete
    Public Property User As AuthenticatedUser Implements IServiceProvider.User
#Enable Warning BC40000 ' Type or member is obsolete
        Get
            ' An explicitly assigned user wins. Otherwise the user is derived on each read from
            ' LocalAuthenticationMode, so changing that mode changes the result until a user is
            ' set.
            If _User IsNot Nothing Then

                Return _User
            End If
            Return Me.LocalAuthenticationMode.User()
        End Get
        Set(value As AuthenticatedUser)
            _User = value
        End Set
    End Property
#Disable Warning BC40000 ' Type or member is obsolete
#Enable Warning BC40000 ' Type or member is obsolete
    Public Property Views As IEnumerable(Of CatalogViewBase) Implements ICatalog.Views

End Class
