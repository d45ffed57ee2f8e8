' Each test builds an action, either from SDL text through SydadexDeserialize or directly as an
' object. It then invokes the action on an EngineContext whose Connection is PostgreSQL or a
' DuckDB file, or on a bare context for file and process actions. The effect is checked with raw
' SQL through Scalar or by reading the files written. PgTable creates a uniquely named one-column
' table that the calling test drops in Finally, and the bulk copies add an EtlEnvironment so that
' a source connection can be found by its name. The shell and start tests run /bin/sh scripts and
' set Unix file modes, so they need a Unix host.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The engine's jobs as the program joins them: a data source read from its SDL text and opened through
''' DataProvider.Create (the PostgreSQL and DuckDB providers stand in DralaZa, found by their mark), actions
''' run by EngineAction.Invoke(EngineContext) on it, the files actions and the in-memory virtual views.
''' PostgreSQL is the server .ci/run starts (BACKEND_PG).
''' </summary>
Public Class EngineTests

    Shared Sub New()
        ' Loads DralaZa, so the providers marked there are among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    Private Shared Function Postgres() As IDataSource
        Dim cs As New Npgsql.NpgsqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("BACKEND_PG"), "Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres"))
        Return $"[POSTGRES CONNECTION] (Name='pg', Host='{cs.Host}', Port={cs.Port}, Username='{cs.Username}', [Database]='{cs.Database}')".SydadexDeserialize(Of IDataSource)()
    End Function

    Private Shared Function Scalar(ds As IDataSource, sql As String) As Object
        ' Every call opens a fresh connection through the provider chosen for ds and disposes it
        ' before returning, so calls share no session state such as temporary tables.
        Using cn = DataProvider.Create(ds).OpenConnection()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Function TempDir() As DirectoryInfo
        ' Each call creates a new folder with a unique name, so tests that write files do not see
        ' each other's output.
        Return Directory.CreateTempSubdirectory("vzengine")
    End Function

    <Fact>
    Public Sub DataSources_PostgreSqlAndDuckDbOpenThroughTheProviderOfTheirMark()
        Dim pg = Postgres()
        Assert.IsType(Of DataSourcePostgreSql)(pg)
        ' Convert accepts whichever integer type the provider returns for 40 + 2, so the check
        ' compares values rather than CLR types.
        Assert.Equal(42, Convert.ToInt32(Scalar(pg, "select 40 + 2")))

        Dim duck As New DatasourceDuckDb With {.Name = "duck", .File = Path.Combine(TempDir.FullName, "test.duckdb")}
        Assert.Equal(7, Convert.ToInt32(Scalar(duck, "select 3 + 4")))
    End Sub

    <Fact>
    Public Sub DataSources_OfTheOtherServersBuildTheirConnectionAsTheCodeDoes()
        Dim sqlServer = "[SQL SERVER CONNECTION] (Name='dw', Server='srv', DatabaseName='DW', Username='u', Password='p')".SydadexDeserialize(Of IDataSource)()
        ' Only the leading keys are pinned; anything the builder appends after Password is not
        ' checked.
        Assert.StartsWith("Data Source=srv;Initial Catalog=DW;Integrated Security=False;User ID=u;Password=p", sqlServer.ConnectionString)

        Dim snowflake = "[SNOWFLAKE CONNECTION] (Name='sf', Account='ab1', [Database]='DB1', Warehouse='wh', Username='u', Password='p')".SydadexDeserialize(Of IDataSource)()
        Assert.Equal("account=ab1;db=DB1;warehouse=wh;user=u;password=p", snowflake.ConnectionString)

        Dim databricks = "[DATABRICKS CONNECTION] (Name='dbx', Host='h.example', HttpPath='/sql/1.0/w', Token='tok', [Catalog]='main')".SydadexDeserialize(Of IDataSource)()
        ' Port=443, SSL=1, AuthMech=3, ThriftTransport=2 and UID=token are not in the SDL text, so
        ' the data source supplies them, and the token becomes PWD.
        Assert.Equal("Driver=Databricks ODBC Driver;Host=h.example;Port=443;HTTPPath=/sql/1.0/w;SSL=1;AuthMech=3;ThriftTransport=2;UID=token;PWD=tok;Catalog=main;", databricks.ConnectionString)

        Dim fabric = "[FABRIC CONNECTION] (Name='fb', Server='srv', [Database]='wh', ClientId='id', ClientSecret='s')".SydadexDeserialize(Of IDataSource)()
        Assert.StartsWith("Data Source=srv;Authentication=", fabric.ConnectionString)
        ' The Authentication value between the two checked ends is left unchecked.
        Assert.EndsWith(";Encrypt=True;User Id=id;Password=s;Database=wh;", fabric.ConnectionString)

        ' Redshift signs in with temporary credentials; the connection is then a PostgreSQL one.
        Dim redshift = CType("[REDSHIFT CONNECTION] (Name='rs', Host='wg1.abc.example', Port=5439, [Database]='dev')".SydadexDeserialize(Of IDataSource)(), DataSourceRedshift)
        ' The temporary user and password are passed in, and the result is parsed back with the
        ' Npgsql builder, so the comparison does not depend on key order or spelling.
        Dim cs As New Npgsql.NpgsqlConnectionStringBuilder(redshift.BuildConnectionString("tmpuser", "tmppw"))
        Assert.Equal(("wg1.abc.example", 5439, "dev", "tmpuser"), (cs.Host, cs.Port, cs.Database, cs.Username))

        ' A generic connection keeps the string it is given; its text tells the provider.
        Dim generic = "[GENERIC CONNECTION] (Name='odbc', ConnectionString='DSN=excel;Dbq=book.xlsx')".SydadexDeserialize(Of IDataSource)()
        Assert.Equal("DSN=excel;Dbq=book.xlsx", generic.ConnectionString)
        Assert.Equal(DataProviderType.ODBC, CType(generic, DataSourceBase).DataProviderType)
        ' The provider type is read from the connection text: the DSN= string gives ODBC, and Data
        ' Source with Initial Catalog gives SqlServer.
        Assert.Equal(DataProviderType.SqlServer, New DatasourceGeneric With {.ConnectionString = "Data Source=srv;Initial Catalog=db"}.DataProviderType)
    End Sub

    <Fact>
    Public Sub ExecuteSql_RunsItsStatementsOnTheConnectionOfTheEngine()
        Dim pg = Postgres()
        Dim table = $"vz_exec_{Guid.NewGuid:N}"
        Dim action As New ExecuteSqlCodeAction With {
            .Code = $"CREATE TABLE {table} (id INT); INSERT INTO {table} (id) VALUES (1); INSERT INTO {table} (id) VALUES (2);".ToStatements}
        Try
            action.Invoke(New EngineContext With {.Connection = pg})
            ' The two inserts leave two rows; count(*) comes back as bigint, so the value is
            ' compared as Int64.
            Assert.Equal(2L, Convert.ToInt64(Scalar(pg, $"select count(*) from {table}")))
        Finally
            Scalar(pg, $"drop table if exists {table}")
        End Try
    End Sub

    ''' <summary>A new PostgreSQL table named with the prefix, holding the values of column n; dropped by the caller.</summary>
    Private Shared Function PgTable(pg As IDataSource, prefix As String, ParamArray values As Integer()) As String
        ' The "N" format gives 32 lowercase hex digits with no dashes, so prefix_digits is a valid
        ' unquoted PostgreSQL identifier, for example vz_src_ followed by the digits.
        Dim table = $"{prefix}_{Guid.NewGuid:N}"
        Scalar(pg, $"CREATE TABLE {table} (n INT)")
        For Each v In values
            ' One INSERT per value, each on its own connection; with no values, as for the
            ' targets, the table stays empty.
            Scalar(pg, $"INSERT INTO {table} (n) VALUES ({v})")
        Next
        Return table
    End Function

    <Fact>
    Public Sub ForEach_RunsItsActionsOnceARowWithTheRowColumnsAsVariables()
        Dim pg = Postgres()
        Dim source = PgTable(pg, "vz_src", 1, 2, 3)
        Dim target = PgTable(pg, "vz_dst")
        Try
            ' The inner statement runs once per source row with @n bound to that row's n: 1, 2 and
            ' 3 insert 10, 20 and 30, giving count 3 and sum 60.
            Dim action = $"[FOR EACH] (Items=(SELECT n FROM {source}), Actions=([EXECUTE SQL] (Code=(INSERT INTO {target} (n) VALUES (@n * 10);))))".SydadexDeserialize(Of EngineAction)()
            action.Invoke(New EngineContext With {.Connection = pg})

            Assert.Equal(3L, Convert.ToInt64(Scalar(pg, $"select count(*) from {target}")))
            Assert.Equal(60L, Convert.ToInt64(Scalar(pg, $"select sum(n) from {target}")))
        Finally
            Scalar(pg, $"drop table if exists {source}; drop table if exists {target}")
        End Try
    End Sub

    <Fact>
    Public Sub LetAndIf_RunTheActionsOnlyWhenTheConditionOnTheLetVariablesHolds()
        Dim pg = Postgres()
        Dim source = PgTable(pg, "vz_src", 1, 2, 3)
        Dim target = PgTable(pg, "vz_dst")
        Try
            Dim insert = Function(value As String) $"[EXECUTE SQL] (Code=(INSERT INTO {target} (n) VALUES ({value});))"
            ' LET binds @total to 3, the source row count. The first IF (3 > 2) inserts 3, and the
            ' second (3 > 5) inserts nothing.
            Dim action = ($"[LET] (Data=(SELECT count(*) AS total FROM {source}), Actions=(" &
                          $"[IF] (Condition=expression(@total > 2), Actions=({insert("@total")})), " &
                          $"[IF] (Condition=expression(@total > 5), Actions=({insert("-1")}))))").SydadexDeserialize(Of EngineAction)()
            action.Invoke(New EngineContext With {.Connection = pg})

            ' If the second IF had run, string_agg would give "3,-1", and Convert.ToInt32 would
            ' throw instead of returning 3.
            Assert.Equal(3, Convert.ToInt32(Scalar(pg, $"select string_agg(n::text, ',') from {target}")))

            Dim twoRows = $"[LET] (Data=(SELECT n FROM {source} WHERE n > 1), Actions=({insert("@n")}))".SydadexDeserialize(Of EngineAction)()
            ' The LET query returns two rows (2 and 3), and LET is expected to refuse more than
            ' one row with a CronoException.
            Assert.Throws(Of CronoException)(Sub() twoRows.Invoke(New EngineContext With {.Connection = pg}))
        Finally
            Scalar(pg, $"drop table if exists {source}; drop table if exists {target}")
        End Try
    End Sub

    <Fact>
    Public Sub BulkTable_CopiesATableFromOneDataSourceToAnother()
        Dim pg = Postgres()
        Dim duck As New DatasourceDuckDb With {.Name = "duck", .File = Path.Combine(TempDir.FullName, "bulk.duckdb")}
        Dim source = PgTable(pg, "vz_bulk", 4, 5, 6)
        Try
            ' The engine's own connection is the DuckDB target, while SourceConnectionName 'pg' is
            ' resolved from the Connections list of the environment.
            Dim engine As New EngineContext With {.Connection = duck, .Environment = New EtlEnvironment With {.Connections = New List(Of IDataSource) From {pg, duck}}}
            Dim action = $"[BULK TABLE] (SourceConnectionName='pg', SchemaName='public', TableName='{source}', TargetSchemaName='main', TargetTableName='copied')".SydadexDeserialize(Of EngineAction)()
            action.Invoke(engine)
            ' The copy holds 4, 5 and 6, so the sum is 15.
            Assert.Equal(15L, Convert.ToInt64(Scalar(duck, "select cast(sum(n) as bigint) from main.copied")))

            ' The default clean mode (Drop) finds the copy through the metadata views and drops it: a second run does not append.
            Dim again = action.SydadexSerialize.SydadexDeserialize(Of EngineAction)()
            again.Invoke(engine)
            Assert.Equal(15L, Convert.ToInt64(Scalar(duck, "select cast(sum(n) as bigint) from main.copied")))
        Finally
            Scalar(pg, $"drop table if exists {source}")
        End Try
    End Sub

    <Fact>
    Public Sub ExportCsv_WritesTheRowsOfTheQuery()
        Dim pg = Postgres()
        Dim source = PgTable(pg, "vz_csv", 7, 8)
        Dim file = Path.Combine(TempDir.FullName, "out.csv")
        Try
            ' ORDER BY fixes the line order that the assertion compares against.
            Dim action = $"CSV (FileName='{file}', Query=(SELECT n FROM {source} ORDER BY n))".SydadexDeserialize(Of EngineAction)()
            action.Invoke(New EngineContext With {.Connection = pg})

            ' Surrounding quotes are trimmed so the check holds whether or not the writer quotes
            ' values; the header line "n" comes first.
            Assert.Equal({"n", "7", "8"}, IO.File.ReadAllLines(file).Select(Function(l) l.Trim(""""c)).ToArray)
        Finally
            Scalar(pg, $"drop table if exists {source}")
        End Try
    End Sub

    <Fact>
    Public Sub ExportDataset_WritesTheTablesOfTheConnectionToADatasetFile()
        Dim pg = Postgres()
        Dim source = PgTable(pg, "vz_ds", 2, 3)
        Dim file = Path.Combine(TempDir.FullName, "tables.xml")
        Try
            Dim export = $"[EXPORT DATASET] ([Output]='{file}', IncludeTables=('public.{source}'))".SydadexDeserialize(Of EngineAction)()
            export.Invoke(New EngineContext With {.Connection = pg})

            ' The file BULK DATASET reads back (it loads it through SqlBulkCopy: SQL Server only).
            Dim table = Assert.Single(New FileInfo(file).ReadDataset.Tables.Cast(Of DataTable))
            ' The table is named by its bare name, without the public schema that IncludeTables
            ' gave.
            Assert.Equal(source, table.TableName)
            Assert.Equal({2, 3}, table.Rows.Cast(Of DataRow).Select(Function(r) Convert.ToInt32(r("n"))).OrderBy(Function(n) n).ToArray)
        Finally
            Scalar(pg, $"drop table if exists {source}")
        End Try
    End Sub

    <Fact>
    Public Sub ExecuteFile_RunsTheStatementsOfASqlFileAndTheActionOfAJobFile()
        Dim pg = Postgres()
        Dim target = PgTable(pg, "vz_file")
        Dim dir = TempDir()
        Dim sqlFile = Path.Combine(dir.FullName, "load.sql")
        Dim jobFile = Path.Combine(dir.FullName, "load.job")
        File.WriteAllText(sqlFile, $"INSERT INTO {target} (n) VALUES (1)")
        ' The SQL file inserts 1, and the job file's two EXECUTE SQL steps insert 2 and then 3.
        File.WriteAllText(jobFile, $"[EXECUTE ACTIONS] (Actions=([EXECUTE SQL] (Code=(INSERT INTO {target} (n) VALUES (2);)), [EXECUTE SQL] (Code=(INSERT INTO {target} (n) VALUES (3);))))")
        Try
            Dim engine As New EngineContext With {.Connection = pg}
            For Each file In {sqlFile, jobFile}
                Dim action = $"[EXECUTE FILE] (Name='{file}')".SydadexDeserialize(Of EngineAction)()
                ' One EXECUTE FILE action per file, on the same engine, so both files write to the
                ' same target.
                action.Invoke(engine)
            Next

            ' Ordering string_agg by n gives "1,2,3" regardless of insertion order.
            Assert.Equal("1,2,3", CStr(Scalar(pg, $"select string_agg(n::text, ',' order by n) from {target}")))
        Finally
            Scalar(pg, $"drop table if exists {target}")
        End Try
    End Sub

    <Fact>
    Public Sub CopyFile_ReadFromItsSdlCopiesTheSourceToTheTarget()
        Dim dir = TempDir()
        Dim source = Path.Combine(dir.FullName, "source.txt")
        Dim target = Path.Combine(dir.FullName, "copy.txt")
        File.WriteAllText(source, "contenido")

        Dim action = $"[COPY FILE] (SourceLocation='{source}', TargetLocation='{target}')".SydadexDeserialize(Of EngineAction)()
        action.Invoke(New EngineContext)

        Assert.Equal("contenido", File.ReadAllText(target))
    End Sub

    <Fact>
    Public Sub ZipAndUnzip_GiveBackTheFileCompressed()
        Dim dir = TempDir()
        Dim source As New FileInfo(Path.Combine(dir.FullName, "data.csv"))
        File.WriteAllText(source.FullName, "a;b" & vbLf & "1;2")
        Dim zip As New FileInfo(Path.Combine(dir.FullName, "data.zip"))
        Dim output = dir.CreateSubdirectory("out")

        ' Call is needed in VB to start a statement with a New expression; the archive is then
        ' unpacked into "out" and compared with the source.
        Call New ZipToAction With {.Source = source, .Target = zip}.Invoke(New EngineContext)
        Call New UnzipToAction With {.Source = zip, .Target = output}.Invoke(New EngineContext)

        Assert.Equal(File.ReadAllText(source.FullName), File.ReadAllText(Path.Combine(output.FullName, "data.csv")))
        ' A target with the .7z extension is refused with a SydadexException.
        Assert.Throws(Of SydadexException)(Sub() Call New ZipToAction With {.Source = source, .Target = New FileInfo(Path.Combine(dir.FullName, "data.7z"))}.Invoke(New EngineContext))
    End Sub

    <Fact>
    Public Sub ShellCommand_RunsTheCommandAndFailsOnAnotherExitCode()
        Dim dir = TempDir()
        Dim mark = Path.Combine(dir.FullName, "ran.txt")

        Dim action = $"[SHELL COMMAND] (Executable='/bin/sh', Arguments=('-c', 'echo ok > {mark}'))".SydadexDeserialize(Of EngineAction)()
        action.Invoke(New EngineContext)
        ' Trim removes the newline that echo writes after "ok".
        Assert.Equal("ok", File.ReadAllText(mark).Trim)

        Dim failing = "[SHELL COMMAND] (Executable='/bin/sh', Arguments=('-c', 'exit 3'))".SydadexDeserialize(Of EngineAction)()
        ' The script exits with code 3, and that non-zero exit code is reported as a
        ' CronoException.
        Assert.Throws(Of CronoException)(Sub() failing.Invoke(New EngineContext))
    End Sub

    <Fact>
    Public Sub DatabaseViews_GiveTheTablesAndColumnsOfTheConnectedDatabase()
        Dim pg = Postgres()
        Dim table = PgTable(pg, "vz_meta")
        Try
            Dim info = pg.GetTableInfo($"public.{table}".ToIdentifier)
            Assert.NotNull(info)
            Assert.True(info.IsTable)
            Assert.Equal({"n"}, info.Columns.Select(Function(c) c.Name).ToArray)
            ' A table that does not exist gives Nothing rather than an exception.
            Assert.Null(pg.GetTableInfo($"public.{table}_missing".ToIdentifier))
        Finally
            Scalar(pg, $"drop table if exists {table}")
        End Try
    End Sub

    <Fact>
    Public Sub CronoViews_ListEveryViewWithItsKindAndDescription()
        Dim views = New CronoViewsCronoView().Table(New TranspileContext With {.EngineContext = New EngineContext})

        ' Sydadex.Sql keeps a shorter copy of this view under the same name (for hosts without ValmeZo): this is ValmeZo's row.
        Dim self = views.Rows.Cast(Of DataRow).Single(Function(r) CStr(r(CronoViewsCronoView.FullNameColumnName)) = "crono.crono_views" AndAlso CStr(r(CronoViewsCronoView.AssemblyColumnName)) = "ValmeZo")
        Assert.Equal("crono_views", CStr(self(CronoViewsCronoView.ViewNameColumnName)))
        Assert.Equal("The virtual views the engine knows: one row per view.", CStr(self(CronoViewsCronoView.DescriptionColumnName)))
        Assert.Contains(views.Rows.Cast(Of DataRow), Function(r) CStr(r(CronoViewsCronoView.FullNameColumnName)) = "crono.dialects")
    End Sub

    <Fact>
    Public Sub ExecuteSentences_RunsPlainStatementsAndQueriesInOrder()
        Dim pg = Postgres()
        Dim table = $"vz_sent_{Guid.NewGuid:N}"
        Try
            ' The trailing SELECT runs as a query after the plain statements; only the effect of
            ' the insert, 5, is checked.
            Dim action = $"[EXECUTE SENTENCES] (Sentences=(CREATE TABLE {table} (n INT); INSERT INTO {table} (n) VALUES (5); SELECT n FROM {table};))".SydadexDeserialize(Of EngineAction)()
            action.Invoke(New EngineContext With {.Connection = pg})

            Assert.Equal(5, Convert.ToInt32(Scalar(pg, $"select sum(n) from {table}")))
        Finally
            Scalar(pg, $"drop table if exists {table}")
        End Try
    End Sub

    <Fact>
    Public Sub ExecuteJob_APlainPathIsAFileOfTheDiskAndAnAddressAWebLocation()
        Dim pg = Postgres()
        Dim target = PgTable(pg, "vz_path")
        Dim dir = TempDir()
        File.WriteAllText(Path.Combine(dir.FullName, "inner.job"), $"[EXECUTE SQL] (Code=(INSERT INTO {target} (n) VALUES (4);))")
        ' A relative path is read from the folder of the job that names it.
        Dim job = Path.Combine(dir.FullName, "outer.job")
        ' The outer job names the inner one by its bare file name, with no folder.
        File.WriteAllText(job, "[EXECUTE JOB] ([File]='inner.job')")
        Try
            Dim action = $"[EXECUTE JOB] ([File]='{job}')".SydadexDeserialize(Of EngineAction)()
            ' A plain path in the File property deserializes to a FileInfoLocation.
            Assert.IsType(Of FileInfoLocation)(CType(action, ExecuteJobAction).File)
            action.Invoke(New EngineContext With {.Connection = pg})

            Assert.Equal(4, Convert.ToInt32(Scalar(pg, $"select sum(n) from {target}")))

            ' A web address stays one through the form the program writes.
            Dim web = New ExecuteJobAction With {.File = New UriLocation("http://example.com/jobs/a.job")}.SydadexSerialize.SydadexDeserialize(Of EngineAction)()
            Dim location = Assert.IsType(Of UriLocation)(CType(web, ExecuteJobAction).File)
            ' After the round trip, the address comes back unchanged with GET as its method,
            ' although no method was set.
            Assert.Equal(("http://example.com/jobs/a.job", "GET"), (location.Uri.ToString, location.Method.Method))
        Finally
            Scalar(pg, $"drop table if exists {target}")
        End Try
    End Sub

    <Fact>
    Public Sub ExecuteProcedure_CallsTheProcedureWithItsParameters()
        Dim pg = Postgres()
        Dim target = PgTable(pg, "vz_proc")
        Dim procedure = $"{target}_add"
        ' The procedure inserts a * 10 + b, so Parameter1=3 and Parameter2=4 give 34; $$ is
        ' PostgreSQL dollar quoting for the body.
        Scalar(pg, $"CREATE PROCEDURE {procedure}(a INT, b INT) LANGUAGE SQL AS $$ INSERT INTO {target} (n) VALUES (a * 10 + b) $$")
        Try
            Dim action = $"[EXECUTE PROCEDURE] (Name='{procedure}', Parameter1=3, Parameter2=4)".SydadexDeserialize(Of EngineAction)()
            action.Invoke(New EngineContext With {.Connection = pg})

            Assert.Equal(34, Convert.ToInt32(Scalar(pg, $"select sum(n) from {target}")))
        Finally
            Scalar(pg, $"drop procedure if exists {procedure}; drop table if exists {target}")
        End Try
    End Sub

    <Fact>
    Public Sub BulkTable_CleanModesEmptyTheTargetOrAppendToIt()
        Dim pg = Postgres()
        Dim source = PgTable(pg, "vz_clean", 1, 2)
        Dim target = $"{source}_copy"
        Try
            ' Source and target are both the PostgreSQL connection, found by the name 'pg' in the
            ' environment.
            Dim engine As New EngineContext With {.Connection = pg, .Environment = New EtlEnvironment With {.Connections = New List(Of IDataSource) From {pg}}}
            Dim bulk = Function(mode As String) $"[BULK TABLE] (SourceConnectionName='pg', SchemaName='public', TableName='{source}', TargetSchemaName='public', TargetTableName='{target}', CleanMode='{mode}')".SydadexDeserialize(Of EngineAction)()
            bulk("Drop").Invoke(engine)
            Dim total = Function() Convert.ToInt64(Scalar(pg, $"select count(*) from {target}"))
            ' Drop creates the copy from scratch, with 2 rows.
            Assert.Equal(2L, total())

            bulk("None").Invoke(engine)
            ' None appends, so the 2 rows are added again to give 4.
            Assert.Equal(4L, total())
            bulk("Delete").Invoke(engine)
            ' Delete empties the target before copying, so 4 rows drop back to 2.
            Assert.Equal(2L, total())
            Scalar(pg, $"INSERT INTO {target} (n) VALUES (9)")
            bulk("Truncate").Invoke(engine)
            ' The extra row makes 3, and Truncate clears the target before the copy, leaving 2.
            Assert.Equal(2L, total())
        Finally
            Scalar(pg, $"drop table if exists {source}; drop table if exists {target}")
        End Try
    End Sub

    <Fact>
    Public Sub Start_RunsTheProgramWithItsParametersAsSwitches()
        Dim dir = TempDir()
        Dim mark = Path.Combine(dir.FullName, "args.txt")
        Dim script = Path.Combine(dir.FullName, "program.sh")
        ' The script writes each argument it receives on its own line into the mark file.
        File.WriteAllText(script, $"#!/bin/sh{vbLf}printf '%s\n' ""$@"" > '{mark}'{vbLf}")
        ' Gives the owner execute permission so the script can be started directly; this call is
        ' not supported on Windows.
        File.SetUnixFileMode(script, UnixFileMode.UserRead Or UnixFileMode.UserWrite Or UnixFileMode.UserExecute)

        Dim action = $"[START] (Filename=FILE '{script}', Params=PARAMETER_LIST (@mode VARCHAR(10) = 'full', @quiet INT = 1))".SydadexDeserialize(Of EngineAction)()
        action.Invoke(New EngineContext)
        ' Each parameter becomes a switch: the text value gives "/@mode:full", while the INT value
        ' 1 gives the bare switch "/@quiet".
        Assert.Equal({"/@mode:full", "/@quiet"}, File.ReadAllLines(mark))

        ' Text on standard error is a failure.
        File.WriteAllText(script, $"#!/bin/sh{vbLf}echo broken >&2{vbLf}")
        ' The same action object is run again on the rewritten script, and output on standard
        ' error makes it throw a SydadexException.
        Assert.Throws(Of SydadexException)(Sub() action.Invoke(New EngineContext))
    End Sub

End Class
