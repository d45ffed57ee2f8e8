' Presents a cube as a catalog. The constructor copies the cube's join query, connection and
' source catalog name. It then creates one table per atomic query and one business item per cube
' item, and passes the finished catalog to the shared catalog initializer. The other members fill
' the catalog interfaces as plain properties. User falls back to the user of the local
' authentication mode.
Imports Sydadex.Sql

<Sql.SerializationPriority(Sql.SerializationPriorities.BusinessItems)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog
    ''' <summary>
    ''' Order matters here. CubeBusinessItem reads FullJoinQuery and Tables from this catalog, so
    ''' both are assigned before Items is built.
    ''' </summary>
    Public Sub New(cube As Cube)
        MyBase.New
        ' New cube catalogs default to Like filtering on columns, the default connection mode and
        ' Windows local authentication.
        Me.DefaultFilterTypeForColumns = Sql.FilterType.Like
        Me.ConnectionMode = ConnectionMode.Default
        Me.LocalAuthenticationMode = SydadexAuthenticationMode.Windows
        Me.FullJoinQuery = cube.FullJoinQuery
        ' The catalog takes the name of the catalog the cube was built from, so the two share a
        ' name.
        Me.Name = cube.SourceCatalog.Name
        Me.DataSource = cube.Connection
        ' Each CubeTable is linked back to this catalog and cast to ITable to fit the interface's
        ' list type.
        Me.Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of Sql.ITable).ToList
        Items = cube.CubeItems.Select(Function(item) New CubeBusinessItem(Me, CType(item, CubeItem))).ToList

        ' The initializer runs last, once the name, data source, tables and items are all in
        ' place.
        ExtensionesDeCatalogo.InitializeCatalog(Me)
    End Sub

#Region "ICommonCatalog"
    ''' <summary>
    ''' The items are marked to be ignored during XML serialization, and the constructor builds them
    ''' from the cube.
    ''' </summary>
    <Sql.XmlIgnore()>
    Public Overloads Property Items As IEnumerable(Of Sql.IBusinessItem) Implements Sql.ICatalog.Items

    Public Overloads Property DataSource As Sql.IDataSource Implements Sql.ICatalog.DataSource

    Public Property Dialect As Sql.SqlDialect Implements Sql.ICatalog.Dialect

    Public Property Guid As String Implements Sql.ICatalog.Guid

    Public Property Name As String Implements Sql.ICatalog.Name

    ''' <summary>
    ''' Holds one CubeTable for each atomic query of the source cube.
    ''' </summary>
    Public Overloads Property Tables As List(Of Sql.ITable) Implements Sql.ICatalog.Tables

    Public Property Authorizations As IEnumerable(Of Sql.IAuthorization) Implements Sql.ICatalog.Authorizations

    Public Property Joins As List(Of Sql.IJoin) Implements Sql.ICatalog.Joins

    Public Property DefaultFilterTypeForColumns As FilterType Implements ISydadexCatalog.DefaultFilterTypeForColumns

    Public Property TableFilter As String Implements ICommonCatalog.TableFilter

    Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage

    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages

    Public Overloads Property Parameters As IEnumerable(Of Parameter) Implements Sql.ICatalog.Parameters

    Public Property DocumentationUrl As System.Uri Implements Sql.ICatalog.DocumentationUrl

    Public Property DocumentationLocation As IDirectoryLocation Implements Sql.ICatalog.DocumentationLocation

    Public Property ServerEndpoints As ServerEndpoints Implements ISydadexCatalog.ServerEndpoints

    Public Property ConnectionMode As ConnectionMode Implements ISydadexCatalog.ConnectionMode

    Public Property CustomConnection As Sql.IDataSource Implements ISydadexCatalog.CustomConnection

    Public Property MakeDirectConnection As Boolean Implements ISydadexCatalog.MakeDirectConnection

    Public Property LocalAuthenticationMode As SydadexAuthenticationMode Implements ISydadexCatalog.LocalAuthenticationMode

    Public Property ApiEnabled As Boolean Implements ISydadexCatalog.ApiEnabled

    Public Property ApiResourceRoot As IApiResource Implements ISydadexCatalog.ApiResourceRoot

    Public Property Routines As IEnumerable(Of Routine) Implements ISydadexCatalog.Routines


    Public Property ShowWarningMessage As Boolean Implements ISydadexCatalog.ShowWarningMessage

    Public Property WarningMessage As ApplicationMessageDefinition Implements ICommonCatalog.WarningMessage

    ''' <summary>
    ''' Parameter updates are accepted and ignored, so the cube catalog keeps no state derived from
    ''' them.
    ''' </summary>
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements Sql.ICatalog.OnParametersUpdated

    End Sub

    Public Sub WriteDocumentation(text As String) Implements Sql.ICatalog.WriteDocumentation
        Throw New NotImplementedException
    End Sub

#End Region
#Region "IDocumentable"
    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements Sql.IDocumentable.DocumentationItems
        Throw New NotImplementedException
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements Sql.IDocumentable.DocumentationParent
        Throw New NotImplementedException
    End Function

    Public Function IsDocumented() As Boolean Implements Sql.IDocumentable.IsDocumented
        Throw New NotImplementedException
    End Function

    Public Function ReadDocumentation() As String Implements Sql.IDocumentable.ReadDocumentation
        Throw New NotImplementedException
    End Function

#End Region

    ''' <summary>
    ''' An explicitly set user wins. If none is set, the user comes from LocalAuthenticationMode,
    ''' which the constructor sets to Windows. Setting Nothing restores that fallback.
    ''' </summary>
    Public Property User As AuthenticatedUser Implements ISydadexCatalog.User
        Get
            If _User IsNot Nothing Then
                Return _User
            Else
                Return LocalAuthenticationMode.User
            End If
        End Get
        Set(value As AuthenticatedUser)
            _User = value
        End Set
    End Property

    Public Property Views As IEnumerable(Of CatalogViewBase) Implements ISydadexCatalog.Views


End Class
