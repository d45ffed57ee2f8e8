' Builds an in-memory catalog from a cube so the cube can be handled like any other common
' catalog. CubeCatalog copies the cube's full join query, name and connection, and wraps each
' atomic query as a table. It then turns each cube item into a CubeBusinessItem. Each item finds
' its SQL definition by looking up its own column in the catalog's full join query. Measures are
' wrapped in a sum. The catalog is initialized only once all items exist.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Description)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    ''' <summary>
    ''' Builds the item's name, definition, format and nested subitems from one cube item. It reads
    ''' the catalog's FullJoinQuery and Tables, so both must already be set on the catalog.
    ''' </summary>
    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        MyBase.New()

        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then
            ' Finds the item's column by matching the column alias against the item name with
            ' EsIgualA. An item without a matching column makes the whole cube fail with an
            ' unknown-column error.
            Dim c As ISydadexColumn = (From col In catalog.FullJoinQuery.Columns Where col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If c Is Nothing Then Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)

            Dim expr As String
            ' With a single table, the alias always comes from that table. With several tables, a
            ' measure reuses the join column's own expression. A dimension is qualified with the
            ' alias of the first table its expression uses.
            If catalog.Tables.Count = 1 Then
                expr = $"{CType(catalog.Tables.Single, ITable).TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                Dim metrica As Boolean = (cubeItem.IsMeasure)
                If metrica Then
                    expr = $"{c.Expression}"
                Else
                    expr = $"{c.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If

            ' Measures are aggregated. For example, one table aliased t0 and a measure item Amount
            ' give sum(t0.Amount), after the name passes through EncorchetaSiToca.
            If cubeItem.IsMeasure Then
                expr = $"sum({expr})"
            End If
            Me.Definition = expr.ToExpression(Nothing)
        End If

        ' Copies the display format from the business item behind the cube expression, when there
        ' is one.
        If cubeItem.Expression.IsBusinessItem Then Me.Format = ExtensionesDeObject_Sql.Cast(Of ICommonBusinessItem)(cubeItem.Expression.BusinessItem).Format

        If cubeItem.Subitems IsNot Nothing Then
            ' Subitems become CubeBusinessItems against the same catalog, recursively, so nested
            ' items follow the same definition rules.
            Me.Items = (From item In cubeItem.Subitems Select New CubeBusinessItem(catalog, CType(item, CubeItem))).ToList
        End If
    End Sub
End Class
<SerializationPriority(SerializationPriorities.Description)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Public Sub New(cube As Cube)
        MyBase.New

        Me.FullJoinQuery = cube.FullJoinQuery
        Me.Name = cube.SourceCatalog.Name
        Me.DataSource = cube.Connection

        ' Tables must be filled before Items below, because each CubeBusinessItem checks
        ' Tables.Count to choose how to qualify its column.
        Me.Tables = (From aq In cube.AtomicQueries Select New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList

        Me.Items = (From cubeItem In cube.CubeItems Select New CubeBusinessItem(Me, CType(cubeItem, CubeItem))).ToList
        ' Runs after Items and Tables are assigned, so initialization sees the complete catalog.
        Me.InitializeCatalog
    End Sub

    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICommonCatalog.Items
    Public Property DataSource As IDataSource Implements ICommonCatalog.DataSource
    Public Property Dialect As SqlDialect Implements ICommonCatalog.Dialect
    Public Property Guid As String Implements ICommonCatalog.Guid
    Public Property Name As String Implements ICommonCatalog.Name
    Public Property Tables As List(Of ITable) Implements ICommonCatalog.Tables
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonCatalog.Authorizations
    Public Property Joins As List(Of IJoin) Implements ICommonCatalog.Joins
    Public Property DefaultFilterTypeForColumns As FilterType = FilterType.Contains Implements ICommonCatalog.DefaultFilterTypeForColumns
    Public Property TableFilter As String Implements ICommonCatalog.TableFilter
    Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
    Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation
    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
    Public Property ConnectionMode As ConnectionMode = ValmeZo.ConnectionMode.Default Implements ICommonCatalog.ConnectionMode
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
    Public Property LocalAuthenticationMode As SydadexAuthenticationMode = SydadexAuthenticationMode.Windows Implements ICommonCatalog.LocalAuthenticationMode
    Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot
    Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines

    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated
    End Sub

    Public Property User As AuthenticatedUser Implements ICommonCatalog.User
        Get
            ' An explicitly assigned user wins. While none is set, or after Nothing is assigned,
            ' the user comes from LocalAuthenticationMode, which defaults to Windows.
            Return If(_User, LocalAuthenticationMode.User)
        End Get
        Set(value As AuthenticatedUser)
            _User = value
        End Set
    End Property

    Public Property Views As IEnumerable(Of CatalogViewBase) Implements ICommonCatalog.Views
End Class
