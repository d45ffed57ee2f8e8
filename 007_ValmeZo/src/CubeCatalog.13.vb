' Presents a cube as a catalog. The constructor copies the cube's full join query, source catalog
' name and connection, wraps each atomic query as a table that points back to this catalog, and
' wraps each cube item as a business item. The order of these steps matters, because building the
' items reads this catalog's FullJoinQuery and Tables. InitializeCatalog runs only after all of
' them are set.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

<SerializationPriorityAttribute(SerializationPriorities.Maximum)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Public Sub New(cube As Cube)
        Me.DefaultFilterTypeForColumns = FilterType.Equals
        Me.ConnectionMode = Common.ConnectionMode.Default
        ' This must be assigned before Items is built, since each CubeBusinessItem looks up its
        ' definition column in this query.
        Me.FullJoinQuery = cube.FullJoinQuery

        Me.Name = cube.SourceCatalog.Name
        Me.DataSource = cube.Connection
        ' Tables must be filled before Items. Item construction checks Tables.Count, and with
        ' exactly one table it qualifies every column with that table's alias.
        Me.Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
        ' Any cube item whose expression has no column with a matching alias throws, and that
        ' aborts the whole constructor.
        Me.Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList

        ' Called last, once Tables, Items and FullJoinQuery hold their values.
        Me.InitializeCatalog
    End Sub

    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of ValmeZo.Parameter)) Implements ICommonCatalog.OnParametersUpdated

    End Sub

    ''' <summary>
    ''' Filled by the constructor with CubeBusinessItem instances, which hold their own subitems in
    ''' nested Items.
    ''' </summary>
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICommonBusinessItemContainer.Items
    Public Property DataSource As IDataSource Implements ICommonCatalog.DataSource
    ''' <summary>
    ''' The constructor assigns none of the properties from here through Routines except Name,
    ''' DataSource, Tables, DefaultFilterTypeForColumns and ConnectionMode. The rest keep their type
    ''' defaults until a caller sets them.
    ''' </summary>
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
    Public Property ConnectionMode As ConnectionMode Implements ICommonCatalog.ConnectionMode
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
    Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot

    Public Property Routines As IEnumerable(Of Common.Routine) Implements ICatalog.Routines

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
End Class
