' Adapts a cube into a catalog. The constructor copies the cube's full-join query, source catalog
' name and connection. It wraps each atomic query as a table owned by this catalog and turns each
' cube item into a business item. The other interface members are plain properties that stay at
' their defaults unless assigned. When no user has been assigned, User is derived from the local
' authentication mode.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Medium)>
Partial Public Class CubeCatalog
Implements ICommonCatalog

  Public Sub New(cube As Cube)
    ' These fixed defaults are no column filtering, the default connection mode and Windows
    ' authentication. The authentication mode also decides the fallback User below.
    DefaultFilterTypeForColumns = FilterType.None
    ConnectionMode = ConnectionMode.Default
    LocalAuthenticationMode = SydadexAuthenticationMode.Windows
    ' FullJoinQuery must be set before Items are built, because each CubeBusinessItem looks up its
    ' column in this query.
    FullJoinQuery = cube.FullJoinQuery
    Name = cube.SourceCatalog.Name
    DataSource = cube.Connection
    ' Tables must be filled before Items for the same reason. Item definitions qualify columns
    ' with table aliases read from catalog.Tables, and the single-table case depends on their
    ' count.
    Tables = (From aq In cube.AtomicQueries()
              Select New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
    ' Each cube item receives this partly built catalog. Nested subitems are created recursively
    ' by CubeBusinessItem.
    Items = (From cubeItem In cube.CubeItems
             Select New CubeBusinessItem(Me, cubeItem)).ToList
    ' Called last, so initialization sees Tables, Items and the data source already filled.
    Me.InitializeCatalog()
  End Sub

  Public Property Items As IEnumerable(Of IBusinessItem) Implements ICommonCatalog.Items
  Public Property DataSource As IDataSource Implements ICatalog.DataSource
  Public Property Dialect As SqlDialect Implements IDataSource.Dialect
  Public Property Guid As String Implements ICatalog.Guid
  Public Property Name As String Implements IExpressionSource.Name
  Public Property Tables As List(Of ITable) Implements ICatalog.Tables
  Public Property Authorizations As IEnumerable(Of IAuthorization) Implements IAtomicQuery.Authorizations
  Public Property Joins As List(Of IJoin) Implements IAtomicQuery.Joins
  Public Property DefaultFilterTypeForColumns As FilterType Implements IAtomicQuery.DefaultFilterTypeForColumns
  Public Property TableFilter As String Implements IAtomicQuery.TableFilter
  Public Property DefaultLanguage As Languages Implements IAtomicQuery.DefaultLanguage
  Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements IAtomicQuery.SecondaryLanguages
  Public Property Parameters As IEnumerable(Of Parameter) Implements IAtomicQuery.Parameters
  ''' <summary>
  ''' The body is empty, so parameter updates have no effect on this catalog.
  ''' </summary>
  Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements IAtomicQuery.OnParametersUpdated
  End Sub
  Public Property DocumentationUrl As Uri Implements IExpressionSource.DocumentationUrl
  Public Property DocumentationLocation As IDirectoryLocation Implements ICatalog.DocumentationLocation
  Public Sub WriteDocumentation(text As String) Implements IDocumentableTreeItemContainer.WriteDocumentation
    Throw New NotImplementedException()
  End Sub
  Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
    Throw New NotImplementedException()
  End Function
  Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItemContainer.DocumentationParent
    Throw New NotImplementedException()
  End Function
  Public Function IsDocumented() As Boolean Implements IDocumentableTreeItemContainer.IsDocumented
    Throw New NotImplementedException()
  End Function
  Public Function ReadDocumentation() As String Implements IDocumentableTreeItemContainer.ReadDocumentation
    Throw New NotImplementedException()
  End Function
  Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
  Public Property ConnectionMode As ConnectionMode Implements ICommonCatalog.ConnectionMode
  Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
  Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
  Public Property LocalAuthenticationMode As SydadexAuthenticationMode Implements ICommonCatalog.LocalAuthenticationMode
  Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines
  Public Property ShowWarningMessage As Boolean Implements ICommonCatalog.ShowWarningMessage
  Public Property WarningMessage As ApplicationMessageDefinition Implements ICommonCatalog.WarningMessage
  ''' <summary>
  ''' An explicitly set user takes priority. Assigning Nothing restores the fallback, which is
  ''' computed from LocalAuthenticationMode on each read, so changing that mode later changes the
  ''' returned user.
  ''' </summary>
  Public Property User As AuthenticatedUser Implements ICommonCatalog.User
    Get
      If _User Is Nothing Then
        Return ExtensionesDeAuthenticationMode.User(LocalAuthenticationMode)
      Else
        Return _User
      End If
    End Get
    Set
      _User = Value
    End Set
  End Property
  Public Property Views As IEnumerable(Of CatalogViewBase) Implements IQueryableCatalog.Views

End Class
