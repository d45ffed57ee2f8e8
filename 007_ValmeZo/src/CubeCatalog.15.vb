' Builds a catalog over a cube. The constructor copies the name from the cube's source catalog and
' the data source from the cube's connection. It then creates one CubeTable per atomic query and
' one CubeBusinessItem per cube item, all pointing back to this catalog, and calls
' InitializeCatalog last. The other members are plain properties. The documentation members throw.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports Sydadex.Sql.QueryExpressions

<SerializationPriority(SerializationPriorities.Higher)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

#Region "IDataSource"

    Public Property DataSource As Sydadex.Sql.IDataSource Implements Sydadex.Sql.ICatalog.DataSource

    Public Property Dialect As SqlDialect Implements ICatalog.Dialect

    Public Property Guid As String Implements Sydadex.Sql.ICatalog.Guid

    Public Property Name As String Implements Sydadex.Sql.ICatalog.Name

    Public Property Tables As List(Of Sydadex.Sql.ITable) Implements Sydadex.Sql.ICatalog.Tables

    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations

    Public Property Joins As List(Of Sydadex.Sql.IJoin) Implements Sydadex.Sql.ICatalog.Joins

    Public Property DefaultFilterTypeForColumns As Sydadex.Sql.FilterType Implements Sydadex.Sql.ICatalog.DefaultFilterTypeForColumns

    Public Property TableFilter As String Implements ICatalog.TableFilter

    Public Property DefaultLanguage As Languages Implements ICatalog.DefaultLanguage

    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICatalog.SecondaryLanguages

    Public Property Parameters As IEnumerable(Of Parameter) Implements ICatalog.Parameters

    ''' <summary>
    ''' Parameter updates are accepted and ignored, because the body is empty.
    ''' </summary>
    Public Sub OnParametersUpdated(updatedParameters as IEnumerable(Of Parameter)) implements ICatalog.OnParametersUpdated
    End Sub

#End Region

#Region "IDocumentableTreeItem"
    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
    ''' <summary>
    ''' Every documentation member in this region throws NotImplementedException, so any caller that
    ''' walks the documentation tree through this catalog fails here.
    ''' </summary>
    Public Sub WriteDocumentation(text As String) Implements ICommonCatalog.WriteDocumentation
        throw new NotImplementedException()
    End Sub

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements ICommonCatalog.DocumentationItems
        throw new NotImplementedException()
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements ICommonCatalog.DocumentationParent
        throw new NotImplementedException()
    End Function

    Public Function IsDocumented() As Boolean Implements ICommonCatalog.IsDocumented
        throw New NotImplementedException()
    End Function
    
    Public Function ReadDocumentation() As String Implements ICommonCatalog.ReadDocumentation
        throw New NotImplementedException()
    End Function

#End Region

#Region "Common"
    Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation

    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints

    Public Property ConnectionMode As ConnectionMode = ConnectionMode.Default Implements ICommonCatalog.ConnectionMode

    Public Property CustomConnection As Sydadex.Sql.IDataSource Implements ICommonCatalog.CustomConnection

    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection

    Public Property ApiEnabled As Boolean Implements ICatalog.ApiEnabled

    Public Property ApiResourceRoot As IApiResource Implements ICatalog.ApiResourceRoot

    Public Property Routines As IEnumerable(Of Routine) Implements ICatalog.Routines

#End Region

#Region "Extra"

    Public Property Items As IEnumerable(Of Sql.IBusinessItem) Implements Sql.INewable.Items

    Public Sub New(cube As Cube)
        DefaultFilterTypeForColumns = FilterType.ExplicitOnly


        ' FullJoinQuery must be set before Items is built. Each CubeBusinessItem looks up its
        ' column among this query's columns and throws when none matches.
        FullJoinQuery = cube.FullJoinQuery()
        Name = cube.SourceCatalog.Name
        DataSource = cube.Connection

        ' Each atomic query becomes a CubeTable whose Catalog is this instance. Tables must be
        ' filled before Items, because CubeBusinessItem uses Tables.Count to choose how it
        ' qualifies column names.
        Tables = (From aq In cube.AtomicQueries Select New CubeTable(cube, aq) With {.Catalog = Me}).Cast (Of Sydadex.Sql.ITable).ToList 

        ' Building the items can throw SydadexException from a CubeBusinessItem, which aborts the
        ' whole constructor before InitializeCatalog runs.
        Items = (From cubeItem As ICubeItem In cube.CubeItems Select New CubeBusinessItem (me,cubeItem)).ToList

        ' Called only after Tables and Items are set, so it sees the finished catalog.
        Me.InitializeCatalog()

    End Sub
#End Region

End Class
