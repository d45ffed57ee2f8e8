' Tests the business model against a live PostgreSQL server: a catalog deployed over an existing
' table, and a dashboard whose panels query a catalog and filter each other. It also tests JWT
' validation and OpenAPI generation, which need no database. Postgres, Scalar and SalesCatalog are
' Friend Shared, so other test classes can build the same data source and sales data. Each
' database test creates tables with a random suffix and drops them in a Finally block, so a rerun
' does not meet leftovers.
Imports System.IO
Imports System.IdentityModel.Tokens.Jwt
Imports System.Net.Http
Imports Microsoft.IdentityModel.Tokens
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The business model's jobs as the program joins them: a catalog deployed to PostgreSQL (the server .ci/run
''' starts, BACKEND_PG), the JWT check the API issuer makes, and the OpenAPI document of an API service.
''' </summary>
Public Class ModelTests

    Shared Sub New()
        ' Loads DralaZa, so the providers marked there are among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    ''' <summary>
    ''' Builds the PostgreSQL source straight from BACKEND_PG, or from the local default on port
    ''' 54329, copying the host, port, database, username and password.
    ''' </summary>
    Friend Shared Function Postgres() As IDataSource
        Dim cs As New Npgsql.NpgsqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("BACKEND_PG"), "Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres"))
        Return New DataSourcePostgreSql With {.Name = "pg", .Host = cs.Host, .Port = cs.Port, .Database = cs.Database, .Username = cs.Username, .Password = cs.Password}
    End Function

    ''' <summary>
    ''' Uses one connection per statement and returns the first column of the first row, or Nothing
    ''' when no rows come back.
    ''' </summary>
    Friend Shared Function Scalar(ds As IDataSource, sql As String) As Object
        Using cn = DataProvider.Create(ds).OpenConnection()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A primary-key column is made non-nullable, and every other column nullable.
    ''' </summary>
    Private Shared Function Column(name As String, dataType As String, Optional isPk As Boolean = False) As CommonTableColumn
        Return New CommonTableColumn With {.Name = name, .DataType = dataType, .IsPk = isPk, .IsNullable = Not isPk}
    End Function

    <Fact>
    Public Sub DeployCatalog_CreatesTablesAndForeignKeysAndDropsColumnsTheModelLacks()
        Dim pg = Postgres()
        ' Eight hex digits of a new Guid keep both table names unique to this run.
        Dim suffix = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim customer = $"vzm_customer_{suffix}"
        Dim order = $"vzm_order_{suffix}"
        ' The catalog names its tables with their schema, as the database reports them.
        Dim customerTableName = $"public.{customer}", orderTableName = $"public.{order}"
        ' The customer table exists already with a column the catalog no longer has.
        Scalar(pg, $"create table {customer} (id int primary key, name varchar(50), obsolete int)")
        Try
            ' The catalog lists only id and name for the customer table, so deploying it must drop
            ' obsolete.
            Dim customerTable As New CommonTable With {.TableName = customerTableName,
                .TableColumns = New List(Of ITableColumn) From {Column("id", "int", True), Column("name", "varchar(50)")}}
            ' The order table does not exist yet and must be created with a foreign key from
            ' customer_id to the customer id, using NO ACTION for both rules.
            Dim orderTable As New CommonTable With {.TableName = orderTableName,
                .TableColumns = New List(Of ITableColumn) From {Column("id", "int", True), Column("customer_id", "int")},
                .ForeignKeys = {New ForeignKey(orderTableName.ToIdentifier, $"fk_{order}", {"customer_id"}, customerTableName, {"id"}, True, ForeignKey.NO_ACTION_RULE, ForeignKey.NO_ACTION_RULE)}}
            Dim catalog As New CommonCatalog With {.DataSource = pg, .Dialect = SqlDialect.Postgres,
                .Tables = New List(Of ITable) From {customerTable, orderTable}}

            Dim deploy As New DeployCatalogAction(catalog, pg)
            deploy.Invoke(New EngineContext With {.Connection = pg})

            ' After the deploy, obsolete is gone (0), the order table has exactly its two columns,
            ' and it has one FOREIGN KEY constraint.
            Assert.Equal(0L, Convert.ToInt64(Scalar(pg, $"select count(*) from information_schema.columns where table_name = '{customer}' and column_name = 'obsolete'")))
            Assert.Equal(2L, Convert.ToInt64(Scalar(pg, $"select count(*) from information_schema.columns where table_name = '{order}'")))
            Assert.Equal(1L, Convert.ToInt64(Scalar(pg, $"select count(*) from information_schema.table_constraints where table_name = '{order}' and constraint_type = 'FOREIGN KEY'")))
        Finally
            ' The order table is dropped first because its foreign key refers to the customer
            ' table.
            Scalar(pg, $"drop table if exists {order}; drop table if exists {customer}")
        End Try
    End Sub

    <Fact>
    Public Sub JsonWebToken_IsValidOnlyWhenSignedByTheIssuerKey()
        Dim issuer = "https://issuer.test"
        ' rsa signs the valid tokens; other is a second key pair used to sign a token under the
        ' same key id.
        Using rsa = Security.Cryptography.RSA.Create(2048), other = Security.Cryptography.RSA.Create(2048)
            Dim key As New RsaSecurityKey(rsa) With {.KeyId = "k1"}
            ' The key set holds only the public parameters, since ExportParameters(False) leaves
            ' out the private ones, under the same kid k1 that the signing key carries.
            Dim jwk = JsonWebKeyConverter.ConvertFromRSASecurityKey(New RsaSecurityKey(rsa.ExportParameters(False)) With {.KeyId = "k1"})
            Dim keys As New JsonWebKeySet
            keys.Keys.Add(jwk)

            Dim token = MakeToken(issuer, key)
            ' A token from the expected issuer signed by rsa is valid, and its payload's sub claim
            ' reads back as alice.
            Assert.True(JsonWebTokens.IsValidToken(token, issuer, keys))
            Assert.Equal("alice", CStr(JsonWebTokens.GetPayload(token)("sub")))

            ' A token with the wrong issuer fails even with the right key, and a token signed by
            ' other under kid k1 fails because its signature does not match the published key.
            Assert.False(JsonWebTokens.IsValidToken(MakeToken("https://other.test", key), issuer, keys))
            Assert.False(JsonWebTokens.IsValidToken(MakeToken(issuer, New RsaSecurityKey(other) With {.KeyId = "k1"}), issuer, keys))
        End Using
    End Sub

    ''' <summary>
    ''' Signs an RS256 token with sub alice that expires five minutes from now, so it is current
    ''' while the test runs.
    ''' </summary>
    Private Shared Function MakeToken(issuer As String, key As SecurityKey) As String
        Dim handler As New JwtSecurityTokenHandler
        Dim descriptor As New SecurityTokenDescriptor With {
            .Issuer = issuer,
            .Subject = New Security.Claims.ClaimsIdentity({New Security.Claims.Claim("sub", "alice")}),
            .Expires = Date.UtcNow.AddMinutes(5),
            .SigningCredentials = New SigningCredentials(key, SecurityAlgorithms.RsaSha256)}
        Return handler.WriteToken(handler.CreateToken(descriptor))
    End Function

    <Fact>
    Public Sub OpenApi_DescribesEachEndpointUnderItsPathAndMethod()
        Dim service As New ApiService With {.Title = "Shop", .Version = "1.2.0"}
        ' The first two endpoints set no Method and are expected under get, so GET is the default;
        ' two endpoints share /customers/{id:int}, with GET and DELETE.
        service.Endpoints = New List(Of Endpoint) From {
            New Endpoint With {.ApiService = service, .Name = "customers", .Path = "/customers", .Summary = "All customers", .Category = "Sales"},
            New Endpoint With {.ApiService = service, .Name = "customer", .Path = "/customers/{id:int}", .Summary = "One customer"},
            New Endpoint With {.ApiService = service, .Name = "deleteCustomer", .Path = "/customers/{id:int}", .Method = HttpMethod.Delete}}

        ' Returns a JSON node tree that the asserts below read by key.
        Dim json = OpenApiGenerator.GenerateOpenApiJson(service, New EngineContext)

        Assert.Equal("3.0.0", CStr(json("openapi")))
        Assert.Equal("Shop", CStr(json("info")("title")))
        Dim paths = json("paths").AsObject
        Assert.Equal("All customers", CStr(paths("/customers")("get")("summary")))
        Assert.Equal("Sales", CStr(paths("/customers")("get")("tags")(0)))
        ' The templated path is found as the only key other than /customers, so the test does not
        ' fix how {id:int} is written; both methods must appear under it, and the first parameter
        ' is named id.
        Dim one = paths.Single(Function(p) p.Key <> "/customers").Value
        Assert.NotNull(one("get"))
        Assert.NotNull(one("delete"))
        Assert.Equal("id", CStr(one("get")("parameters")(0)("name")))
    End Sub

    ''' <summary>A catalog on PostgreSQL over a new sales table (region, amount): Region and Amount (their sum).</summary>
    Friend Shared Function SalesCatalog(pg As IDataSource, table As String) As CommonCatalog
        ' Three rows, N 1, N 2 and S 5, so Amount summed by Region gives N 3 and S 5, and 8 in
        ' total.
        Scalar(pg, $"create table {table} (region varchar(10), amount int); insert into {table} values ('N', 1), ('N', 2), ('S', 5)")
        Dim sales As New CommonTable With {.TableName = table, .TableAlias = "s",
            .TableColumns = New List(Of ITableColumn) From {Column("region", "varchar(10)"), Column("amount", "int")}}
        Dim catalog As New CommonCatalog With {.Name = "shop", .DataSource = pg, .Dialect = SqlDialect.Postgres, .LocalAuthenticationMode = SydadexAuthenticationMode.None, .Tables = New List(Of ITable) From {sales},
            .Items = New List(Of IBusinessItem) From {
                New CommonBusinessItem With {.Name = "Region", .Definition = "s.region".ToExpression},
                New CommonBusinessItem With {.Name = "Amount", .Definition = "SUM(s.amount)".ToExpression}}}
        catalog.Initialize(New InitializationOptions)
        Return catalog
    End Function

    <Fact>
    Public Sub Dashboard_PanelRunsOnPostgreSqlFiltersBySelectedRowsAndIsSavedAndReadBack()
        Dim pg = Postgres()
        Dim table = $"vzm_sales_{Guid.NewGuid.ToString("N").Substring(0, 8)}"
        Try
            Dim catalog = SalesCatalog(pg, table)
            ' The dashboard is made on the catalog's file, as the program opens one.
            Dim catalogFile = Path.Combine(Path.GetTempPath, $"{table}.metadata")
            ' The dashboard is opened on a file holding the serialized catalog, written to the
            ' temp folder under the table's name.
            IO.File.WriteAllText(catalogFile, catalog.SydadexSerialize)
            Dim dashboard As New Dashboard(New FileInfo(catalogFile))
            Dim report = dashboard.NewReport("Sales")
            Dim sheet = report.Sheets.Single()
            ' Both panels query the catalog named shop: byRegion pairs Region with its Amount, and
            ' total asks for Amount alone.
            Dim byRegion = sheet.NuevoPanel("SELECT [Region], [Amount] FROM DATABASE [shop]")
            byRegion.Name = "byRegion"
            Dim total = sheet.NuevoPanel("SELECT [Amount] FROM DATABASE [shop]")
            total.Name = "total"

            ' Shown, the report runs the pending panels of its visible sheet.
            sheet.EsVisible = True
            ' Once both the sheet and the report are visible, the two pending panels run; rows are
            ' sorted before comparing, so the order the server returns them in does not matter.
            report.IsVisible = True
            Assert.Equal({"N|3", "S|5"}, byRegion.DataTable.Rows.Cast(Of DataRow).Select(Function(r) $"{r("Region")}|{r("Amount")}").OrderBy(Function(s) s))
            Assert.Equal(8, Convert.ToInt32(total.DataTable.Rows(0)("Amount")))

            ' Selecting the North row filters the other panel of the sheet.
            byRegion.RowsSeleccionadas = byRegion.DataTable.Rows.Cast(Of DataRow).Where(Function(r) CStr(r("Region")) = "N").ToList
            ' With the N row selected, total sums only North's 1 and 2, giving 3.
            Assert.Equal(3, Convert.ToInt32(total.DataTable.Rows(0)("Amount")))

            ' Saved and read back (the file names its catalog by Guid only, so it is not loaded here), the
            ' dashboard keeps its report, sheet and panels with their queries' columns.
            Dim back = dashboard.FileContent.SydadexDeserialize(Of Dashboard)()
            ' Exactly one Report is expected, with one sheet whose layout holds both panels, in
            ' the order byRegion then total.
            Dim panels = back.Reports.OfType(Of Report).Single.Sheets.Single.Layout.DataPanels.ToList
            Assert.Equal({"byRegion", "total"}, panels.Select(Function(p) p.Name))
            ' The aliases come from the first panel's saved query, Region then Amount, as written
            ' in its SELECT.
            Assert.Equal({"Region", "Amount"}, panels(0).Consulta.Columns.Select(Function(c) c.Alias))
        Finally
            Scalar(pg, $"drop table if exists {table}")
        End Try
    End Sub

End Class
