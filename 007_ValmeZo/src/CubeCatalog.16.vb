' Builds a catalog view of a cube inside the constructor. Column filters default to Equal, and the
' join query, name and connection are taken from the cube. Each atomic query becomes a CubeTable
' that points back to this catalog, and each cube item becomes a CubeBusinessItem.
' InitializeCatalog runs only after Tables and Items are filled, and parameters passed to
' OnParametersUpdated are ignored.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Partial Public Class CubeCatalog
   Implements ICommonCatalog

   Public Sub New(cube As Cube)
      DefaultFilterTypeForColumns = FilterType.Equal
      Me.FullJoinQuery = cube.FullJoinQuery()
      Me.Name = cube.SourceCatalog.Name
      Me.DataSource = cube.Connection
      ' Cast(Of ITable) is needed because List(Of T) is not covariant, so a List(Of CubeTable)
      ' could not be assigned to Tables.
      Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
      ' CType throws InvalidCastException if a cube item is not a CubeItem. Items is an
      ' IEnumerable, which is covariant, so no Cast is needed here.
      Items = cube.CubeItems.Select(Function(item) New CubeBusinessItem(Me, CType(item, CubeItem))).ToList
      Me.InitializeCatalog()
   End Sub

   Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items

   Public Property DataSource As IDataSource Implements ICatalog.DataSource

   Public Property Dialect As SqlDialect Implements ICatalog.Dialect

   Public Property Guid As String Implements ICatalog.Guid

   Public Property Name As String Implements ICatalog.Name

   Public Property Snowflakes As IEnumerable(Of ISnowflake) Implements ICatalog.Snowflakes

   Public Property Tables As List(Of ITable) Implements ICatalog.Tables

   Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations

   Public Property Joins As List(Of IJoin) Implements ICatalog.Joins

   Public Property DefaultFilterTypeForColumns As FilterType Implements ICatalog.DefaultFilterTypeForColumns

   Public Property TableFilter As String Implements ICatalog.TableFilter

   Public Property DefaultLanguage As Languages Implements ICatalog.DefaultLanguage

   Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICatalog.SecondaryLanguages

   Public Property Parameters As IEnumerable(Of Parameter) Implements ICatalog.Parameters

   Public Property DocumentationUrl As Uri
   Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated

   End Sub
End Class
