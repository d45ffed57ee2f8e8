' Checks the virtual views in two ways and then the markdown builder. The in-memory views are
' asked for their Table directly, while the information-schema views are transpiled with RenreVo
' and the resulting SQL is run on PostgreSQL through Run. The markdown test lays out a temporary
' site on disk and processes a page against a DuckDB file connection. The database test creates
' uniquely named tables and drops them in Finally, so it leaves nothing behind even when an
' assertion fails.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The virtual views as the engine reads them (the in-memory ones give the table the engine loads, the
''' database ones give the SQL the engine runs on the connection: PostgreSQL, the server .ci/run starts,
''' BACKEND_PG) and the markdown builder.
''' </summary>
Public Class CatalogTests

    Shared Sub New()
        ' Loads DralaZa, so the providers marked there are among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    Private Shared Function Postgres() As IDataSource
        Dim cs As New Npgsql.NpgsqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("BACKEND_PG"), "Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres"))
        ' The data source is read from SDL text, so the POSTGRES CONNECTION reader is exercised
        ' along the way; only host, port, user name and database are passed on.
        Return $"[POSTGRES CONNECTION] (Name='pg', Host='{cs.Host}', Port={cs.Port}, Username='{cs.Username}', [Database]='{cs.Database}')".SydadexDeserialize(Of IDataSource)()
    End Function

    Private Shared Sub Execute(ds As IDataSource, sql As String)
        ' Unlike a scalar helper, this discards any result, so it is used only for DDL and
        ' multi-statement scripts.
        Using cn = DataProvider.Create(ds).OpenConnection()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Function Rows(dt As DataTable) As IEnumerable(Of DataRow)
        ' Gives a typed sequence, so the assertions can use LINQ over the rows.
        Return dt.Rows.Cast(Of DataRow)
    End Function

    ''' <summary>The rows of a view's query, run by the engine on the connection.</summary>
    Private Shared Function Run(view As ICronoView, ds As IDataSource) As DataTable
        ' One EngineContext serves both steps: it goes into the transpile context with the
        ' connection, and then into the execution of the produced SQL.
        Dim engine As New EngineContext With {.Connection = ds}
        Dim sql = view.RenreVo(New TranspileContext With {.EngineContext = engine, .Connection = ds})
        Return New QueryExecutionAction(ds, sql).ExecuteQuery(engine)
    End Function

    <Fact>
    Public Sub VirtualViews_InMemoryViewsGiveTheirRows()
        Dim context As New TranspileContext With {.EngineContext = New EngineContext}

        Dim countries = New CountriesCronoView().Table(context)
        ' Only one known row is checked, so additions to the country list do not break the test.
        Assert.Contains(Rows(countries), Function(r) CStr(r(CountriesCronoView.IsoColumnName)) = "ES")

        Dim zones = New TimeZonesCronoView().Table(context)
        Assert.NotEmpty(Rows(zones))
        Assert.Contains(TimeZonesCronoView.IanacodeColumnName, zones.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))

        Dim dir = Directory.CreateTempSubdirectory("vzserver")
        File.WriteAllText(Path.Combine(dir.FullName, "a.txt"), "a")
        File.WriteAllText(Path.Combine(dir.CreateSubdirectory("sub").FullName, "b.csv"), "b")
        ' AllDirectories makes the view descend into "sub", so b.csv appears at Level 1 beside
        ' a.txt at Level 0.
        Dim files = New FilesSydadexView With {.Location = dir.FullName, .AllDirectories = True}.Table(context)
        ' The rows are sorted as strings because the order in which the view lists files is not
        ' asserted.
        Assert.Equal({"a.txt|0", "b.csv|1"}, Rows(files).Select(Function(r) $"{r("Name")}|{r("Level")}").OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub VirtualViews_InformationSchemaViewsReadTheTablesColumnsAndKeysOfPostgreSql()
        Dim pg = Postgres()
        Dim suffix = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim parent = $"vzs_parent_{suffix}"
        Dim child = $"vzs_child_{suffix}"
        ' The child's reference to the parent gives it both a primary-key and a foreign-key
        ' constraint, which is what the two Single checks below count.
        Execute(pg, $"create table {parent} (id int primary key); create table {child} (id int primary key, parent_id int references {parent} (id))")
        Try
            Dim tables = Run(New TablesCronoView, pg)
            Assert.Contains(Rows(tables), Function(r) CStr(r(TablesCronoView.TableNameColumnName)) = child)

            Dim columns = Run(New AnsiColumnsCronoView, pg)
            ' Filtering by table name keeps other tables on the shared server out, and sorting
            ' removes any dependence on the view's row order.
            Assert.Equal({"id", "parent_id"}, Rows(columns).Where(Function(r) CStr(r(AnsiColumnsCronoView.TableNameColumnName)) = child).Select(Function(r) CStr(r(AnsiColumnsCronoView.ColumnNameColumnName))).OrderBy(Function(s) s))

            Dim keys = Rows(Run(New TableConstraintsCronoView, pg)).Where(Function(r) CStr(r(TableConstraintsCronoView.TableNameColumnName)) = child).ToList
            ' Assert.Single fails on zero or on more than one match, so the child must have
            ' exactly one primary key and exactly one foreign key.
            Assert.Single(keys, Function(r) CBool(r(TableConstraintsCronoView.IsPrimaryKeyColumnName)))
            Assert.Single(keys, Function(r) CBool(r(TableConstraintsCronoView.IsForeignKeyColumnName)))
        Finally
            ' The child is dropped first, because PostgreSQL refuses to drop a table that a
            ' foreign key still references unless CASCADE is given.
            Execute(pg, $"drop table if exists {child}; drop table if exists {parent}")
        End Try
    End Sub

    <Fact>
    Public Sub MarkdownBuilder_InterpolatesRunsTableBlocksAndPointsAssetsAtTheSiteRoot()
        Dim site = Directory.CreateTempSubdirectory("vzserver-site")
        ' The empty site.config sits in the site folder, and the expected link at 415 is rooted at
        ' that folder: img/logo.png in docs/page.md becomes /docs/img/logo.png.
        File.WriteAllText(Path.Combine(site.FullName, "site.config"), "")
        Dim docs = site.CreateSubdirectory("docs")
        File.WriteAllBytes(Path.Combine(docs.CreateSubdirectory("img").FullName, "logo.png"), {1, 2, 3})
        Dim page As New FileInfo(Path.Combine(docs.FullName, "page.md"))
        ' The page has three parts: an interpolation, {{40 + 2}}, expected as 42; an image link
        ' that is rewritten; and a table block whose query runs on the engine connection and is
        ' expected as an HTML cell holding 5.
        Dim md = String.Join(vbLf, "# Total {{40 + 2}}", "![logo](img/logo.png)", "```table", "SELECT 5 AS five;", "```")
        File.WriteAllText(page.FullName, md)
        ' The DuckDB file lives inside the site folder and serves as the engine connection for the
        ' table block.
        Dim duck As New DatasourceDuckDb With {.Name = "duck", .File = Path.Combine(site.FullName, "md.duckdb")}

        Dim builder As New MarkdownBuilderAction(md, New FileInfoLocation(page), Nothing)
        builder.Process(New EngineContext With {.Connection = duck})

        Assert.Contains("# Total 42", builder.Markdown)
        Assert.Contains("![logo](/docs/img/logo.png)", builder.Markdown)
        Assert.Matches("<td[^>]*>5</td>", builder.Markdown)
        ' The referenced asset is collected as exactly one file, named by its file name without
        ' the folder.
        Assert.Equal("logo.png", builder.Files.Single.FileName)
    End Sub

End Class
