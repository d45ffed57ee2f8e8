' Builds a one-table catalog over a freshly created PostgreSQL table, hangs a two-level resource
' tree on it, and drives the resulting MetadataApiService through reads, a post, a put and a
' delete, then reads again. Postgres turns BACKEND_PG, or the local default, into a data source,
' Scalar runs raw SQL on it through the provider, and CustomersApi assembles the catalog, its
' business items and the resource tree. The table name gets a random suffix for each run and is
' dropped in Finally, so runs do not collide or leave tables behind.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The metadata API service over a catalog on PostgreSQL (the server .ci/run starts, BACKEND_PG): its resource
''' tree read, written and deleted through Get/Post/Put/Delete as the program calls them.
''' </summary>
Public Class ApiTests

    ''' <summary>
    ''' A shared constructor runs once, before the first instance is created, so the assembly is
    ''' loaded before any test asks DataProvider.Create for a provider; the local variable itself is
    ''' never read.
    ''' </summary>
    Shared Sub New()
        ' Loads DralaZa, so the providers marked there are among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    Private Shared Function Postgres() As IDataSource
        ' If() takes BACKEND_PG when it is set and the default on port 54329 otherwise; the
        ' builder parses the string so its parts can be copied one by one.
        Dim cs As New Npgsql.NpgsqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("BACKEND_PG"), "Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres"))
        ' Only host, port, user name and database are carried into the data source; no other key
        ' of the parsed string is copied.
        Return New DataSourcePostgreSql With {.Name = "pg", .Host = cs.Host, .Port = cs.Port, .Username = cs.Username, .Database = cs.Database}
    End Function

    Private Shared Function Scalar(ds As IDataSource, sql As String) As Object
        ' Each call opens its own connection through the provider chosen for ds, and the Using
        ' blocks dispose the command and the connection even when the statement throws.
        Using cn = DataProvider.Create(ds).OpenConnection()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Function Column(name As String, dataType As String, Optional isPk As Boolean = False) As CommonTableColumn
        ' A key column is made non-nullable and every other column nullable: Column("id", "int",
        ' True) gives IsPk True and IsNullable False.
        Return New CommonTableColumn With {.Name = name, .DataType = dataType, .IsPk = isPk, .IsNullable = Not isPk}
    End Function

    ''' <summary>
    ''' customers (a list of id and name, POST adds one) and customers/:id (one of them by its id: GET, PUT, DELETE).
    ''' </summary>
    Private Shared Function CustomersApi(pg As IDataSource, table As String) As MetadataApiService
        ' The alias "c" is the name that the business item definitions ("c.id") and each
        ' resource's Table property refer to.
        Dim customers As New CommonTable With {.TableName = table, .TableAlias = "c", .PkColumns = New List(Of String) From {"id"},
            .TableColumns = New List(Of ITableColumn) From {Column("id", "int", True), Column("name", "varchar(50)")}}
        Dim catalog As New CommonCatalog With {.Name = "shop", .DataSource = pg, .Dialect = SqlDialect.Postgres,
            .LocalAuthenticationMode = SydadexAuthenticationMode.None, .Tables = New List(Of ITable) From {customers}}
        catalog.Items = New List(Of IBusinessItem) From {
            New CommonBusinessItem With {.Name = "Id", .Definition = "c.id".ToExpression(catalog)},
            New CommonBusinessItem With {.Name = "Name", .Definition = "c.name".ToExpression(catalog)}}
        ' The business items are added before Initialize, and the API field expressions that name
        ' them in brackets are parsed only afterwards.
        catalog.Initialize(New InitializationOptions)
        ' A lambda rather than one list, so each resource receives its own ApiData instances;
        ' OrderPosition 1 on id matches the asserted orders 1, 2 and 1, 3.
        Dim fields = Function() New List(Of IApiData) From {
            New ApiData With {.Name = "id", .Expression = "[Id]".ToExpression(catalog), .OrderPosition = 1},
            New ApiData With {.Name = "name", .Expression = "[Name]".ToExpression(catalog)}}
        ' The segment ":id#Number" captures the id that the predicate binds as @id: "customers/2"
        ' gives @id = 2, which selects Luis.
        catalog.ApiResourceRoot = New ApiResource With {.Path = "customers", .Table = "c", .AllowGET = True, .AllowPOST = True,
            .Data = New ApiData With {.DirectoryKind = ApiDirectoryKind.ObjectArray, .Items = fields()},
            .Items = {New ApiResource With {.Path = ":id#Number", .Table = "c", .AllowGET = True, .AllowPUT = True, .AllowDELETE = True,
                .Data = New ApiData With {.DirectoryKind = ApiDirectoryKind.Object, .Predicate = "[Id] = @id".ToExpression(catalog), .Items = fields()}}}}
        Return New MetadataApiService(catalog)
    End Function

    Public Class Customer
        Public Property id As Integer
        Public Property name As String
    End Class

    <Fact>
    Public Sub MetadataApi_GetsPostsPutsAndDeletesTheRowsOfItsResources()
        Dim pg = Postgres()
        ' The first 8 hex digits of a GUID keep the table name unique per run and valid as an
        ' unquoted identifier.
        Dim table = $"vza_customer_{Guid.NewGuid.ToString("N").Substring(0, 8)}"
        Scalar(pg, $"create table {table} (id int primary key, name varchar(50)); insert into {table} values (1, 'Ana'), (2, 'Luis')")
        Try
            Dim api = CustomersApi(pg, table)

            Assert.Equal({"1|Ana", "2|Luis"}, api.GetObjectArray(Of Customer)("customers", Nothing).Select(Function(c) $"{c.id}|{c.name}"))
            Assert.Equal("Luis", api.GetObject(Of Customer)("customers/2", Nothing).name)

            api.Post("customers", New Customer With {.id = 3, .name = "Eva"}, Nothing)
            api.Put("customers/1", New Customer With {.id = 1, .name = "Ana María"}, Nothing)
            ' After these three calls, row 1 is renamed, row 2 is gone and row 3 is added, so two
            ' rows remain.
            api.Delete("customers/2", Nothing)

            Assert.Equal({"1|Ana María", "3|Eva"}, api.GetObjectArray(Of Customer)("customers", Nothing).Select(Function(c) $"{c.id}|{c.name}"))
            ' count(*) is a bigint in PostgreSQL, so the value is converted to Int64 and compared
            ' with 2L.
            Assert.Equal(2L, Convert.ToInt64(Scalar(pg, $"select count(*) from {table}")))
            Assert.False(api.Exists("customers/2"))
            ' A path with no matching root resource throws RouteNotFoundApiException instead of
            ' returning an empty result.
            Assert.Throws(Of RouteNotFoundApiException)(Function() api.Get("suppliers"))
        Finally
            Scalar(pg, $"drop table if exists {table}")
        End Try
    End Sub

End Class
