' Builds a catalog that exposes a cube through the common catalog interface. CubeCatalog takes the
' cube's full-join query, connection and atomic queries, and wraps each atomic query as a table.
' It then turns each cube item into a CubeBusinessItem, whose SQL definition refers either to a
' single table alias or to the joined column's expression. Tables must be filled before Items,
' because each CubeBusinessItem reads catalog.Tables and catalog.FullJoinQuery while it is built.
' Measures are wrapped in sum(...), and sub-items are built recursively against the same catalog.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Catalogo)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem


    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            ' Looks up the full-join column whose alias matches the item name; if no column
            ' matches, the constructor throws instead of building a definition.
            Dim column = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If column Is Nothing Then
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            Dim q As String
            ' With one table, the item is referenced through that table's alias, e.g. alias t and
            ' item Amount give t.Amount, with the name passed through EncorchetaSiToca.
            If catalog.Tables.Count = 1 Then
                q = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                ' With several tables, a measure takes the joined column's own expression text,
                ' while a non-measure is qualified with the alias of the first table its
                ' expression uses.
                If cubeItem.IsMeasure Then
                    q = $"{column.Expression.ToString}"
                Else
                    q = $"{column.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If
            ' Measures are aggregated, so the single-table case t.Amount becomes sum(t.Amount)
            ' before it is parsed into an expression.
            If cubeItem.IsMeasure Then
                q = $"sum({q})"
            End If
            Me.Definition = q.ToExpression
        End If
        If cubeItem.Expression.IsBusinessItem Then
            ' Takes the display format from the business item that the cube item's expression
            ' points to.
            Me.Format = ExtensionesDeObject_Sql.Cast(Of ICommonBusinessItem)(cubeItem.Expression.BusinessItem).Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            ' Sub-items get the same catalog, so they resolve against the same FullJoinQuery and
            ' Tables as their parent.
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub

End Class

<SerializationPriority(SerializationPriorities.Catalogo)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Public Sub New(cube As Cube)
        Me.FullJoinQuery = cube.FullJoinQuery
        Me.Name = cube.SourceCatalog.Name
        Me.DataSource = cube.Connection
        ' Each CubeTable is linked back to this catalog. Tables is set before Items because the
        ' CubeBusinessItem constructor uses Tables.Count and Tables.Single.
        Me.Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
        Me.Items = cube.CubeItems.Select(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList
        ' Runs only after Tables and Items are assigned, so it sees the fully built catalog.
        Me.InitializeCatalog()
    End Sub

    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items

    Public Property DataSource As IDataSource Implements IPhysicalCatalog.DataSource

    Public Property Dialect As SqlDialect Implements IPhysicalCatalog.Dialect

    Public Property Guid As String Implements ICatalog.Guid

    Public Property Name As String Implements ICatalog.Name

    Public Property Tables As List(Of ITable) Implements ICatalog.Tables

    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations

    Public Property Joins As List(Of IJoin) Implements ICatalog.Joins

    Public Property DefaultFilterTypeForColumns As FilterType = FilterType.IfVisible Implements ICatalog.DefaultFilterTypeForColumns

    Public Property TableFilter As String Implements ICatalog.TableFilter

    Public Property DefaultLanguage As Languages Implements ICatalog.DefaultLanguage

    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICatalog.SecondaryLanguages

    Public Property Parameters As IEnumerable(Of Parameter) Implements ICatalog.Parameters

    Public Property DocumentationUrl As Uri Implements ICatalog.DocumentationUrl

    Public Property DocumentationLocation As IDirectoryLocation Implements ICatalog.DocumentationLocation

    Public Property ServerEndpoints As ServerEndpoints Implements ICatalog.ServerEndpoints

    Public Property ConnectionMode As ConnectionMode = ConnectionMode.Default Implements ICatalog.ConnectionMode

    Public Property CustomConnection As IDataSource Implements ICatalog.CustomConnection

    Public Property MakeDirectConnection As Boolean Implements ICatalog.MakeDirectConnection

    Public Property LocalAuthenticationMode As SydadexAuthenticationMode = SydadexAuthenticationMode.Windows Implements ICatalog.LocalAuthenticationMode

    Public Property ApiEnabled As Boolean Implements ICatalog.ApiEnabled

    Public Property ApiResourceRoot As IApiResource Implements ICatalog.ApiResourceRoot

    Public Property Routines As IEnumerable(Of Routine) Implements ICatalog.Routines

    ''' <summary>
    ''' Parameter updates are accepted and ignored.
    ''' </summary>
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICatalog.OnParametersUpdated
    End Sub

    Public Property User As AuthenticatedUser
        Get
            ' If no user was set explicitly, the user comes from LocalAuthenticationMode;
            ' assigning Nothing brings that fallback back.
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

End Class
