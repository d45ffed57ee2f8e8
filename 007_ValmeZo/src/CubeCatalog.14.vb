' Holds the ICommonCatalog members of a cube catalog as plain auto-properties, with no logic of
' their own. The cube constructor fills the name, data source, tables, business items, default
' filter type and connection mode. Every other property keeps its type's default until something
' assigns it.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    ''' <summary>
    ''' The constructor assigns a List of CubeBusinessItem here, one entry per cube item.
    ''' </summary>
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICommonCatalog.Items
    Public Property DataSource As IDataSource Implements ICommonCatalog.DataSource
    Public Property Dialect As SqlDialect Implements ICommonCatalog.Dialect
    Public Property Guid As String Implements ICommonCatalog.Guid
    Public Property Name As String Implements ICommonCatalog.Name
    ''' <summary>
    ''' Holds one CubeTable per atomic query of the cube, each with its Catalog pointing back to
    ''' this instance. A business item reads the single table's alias when this list has exactly one
    ''' entry.
    ''' </summary>
    Public Property Tables As List(Of ITable) Implements ICommonCatalog.Tables
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonCatalog.Authorizations
    Public Property Joins As List(Of IJoin) Implements ICommonCatalog.Joins
    Public Property DefaultFilterTypeForColumns As FilterType Implements ICommonCatalog.DefaultFilterTypeForColumns
    Public Property TableFilter As String Implements ICommonCatalog.TableFilter
    Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
    Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation
    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
    Public Property ConnectionMode As ConnectionMode Implements ICommonCatalog.ConnectionMode
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
    Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot
    Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines

    ''' <summary>
    ''' The body is empty, so updated parameters change nothing in this catalog.
    ''' </summary>
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated
    End Sub

End Class
