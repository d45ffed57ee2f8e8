Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' BULK CSV/JSON/XML/DATASET read a file into DataTables and load each one through BulkDataTableAction, which
''' writes with SqlBulkCopy (SQL Server only, as the code is). So each load is followed up to that call: on
''' PostgreSQL the schema, clean and CREATE TABLE run for real and SqlBulkCopy refuses the connection string;
''' the loads that take a SQL Server connection reach the server (none runs here).
''' </summary>
Public Class BulkTests

    Shared Sub New()
        ' Loads DralaZa, so the providers marked there are among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    Private Shared ReadOnly Pg As New Npgsql.NpgsqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("BACKEND_PG"), "Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres"))

    Private Shared ReadOnly PostgresSdl As String = $"[POSTGRES CONNECTION] (Name='pg', Host='{Pg.Host}', Port={Pg.Port}, Username='{Pg.Username}', [Database]='{Pg.Database}')"

    ''' <summary>No server listens on port 1 of this machine.</summary>
    Private Const SqlServerSdl As String = "[SQL SERVER CONNECTION] (Name='dw', Server='127.0.0.1,1', DatabaseName='DW', Username='u', Password='p')"

    Private Shared Function Scalar(sql As String) As Object
        Using cn As New Npgsql.NpgsqlConnection(Pg.ConnectionString), cmd As New Npgsql.NpgsqlCommand(sql, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>The columns of a PostgreSQL table, name:type, in order, and its row count.</summary>
    Private Shared Function PgTable(schema As String, table As String) As String
        Dim columns = Scalar($"select string_agg(column_name || ':' || data_type, ',' order by ordinal_position) from information_schema.columns where table_schema = '{schema}' and table_name = '{table}'")
        Return $"{columns} ({Scalar($"select count(*) from ""{schema}"".""{table}""")} rows)"
    End Function

    ''' <summary>The BulkDataTableAction the engine ran, and the exception that stopped it.</summary>
    Private Shared Function RunToTheBulkCopy(sdl As String, engine As EngineContext) As (Load As BulkDataTableAction, Failure As Exception)
        Dim action = sdl.SydadexDeserialize(Of EngineAction)()
        Dim failure = Record.Exception(Sub() engine.Execute(action))
        Dim load = action.CalledActions.OfType(Of BulkDataTableAction).Single
        Return (load, failure)
    End Function

    <Fact>
    Public Sub BulkDataset_CreatesEachTableOfTheFileAndHandsItsRowsToTheBulkCopy()
        Dim schema = $"bulk5_ds_{Guid.NewGuid:N}"
        Dim file = Path.Combine(Directory.CreateTempSubdirectory("bulk5").FullName, "shop.xml")
        Using ds As New DataSet("shop")
            Dim orders = ds.Tables.Add("orders")
            orders.Columns.Add("id", GetType(Integer))
            orders.Columns.Add("name", GetType(String))
            orders.Rows.Add(1, "pen")
            orders.Rows.Add(2, "ink")
            ds.WriteXml(file, XmlWriteMode.WriteSchema)
        End Using
        Try
            Dim run = RunToTheBulkCopy($"[BULK DATASET] (Dataset=[FILE LOCATION] ([File]='{file}'), TargetSchema='{schema}', TablePrefix='imp_', Connection={PostgresSdl})", New EngineContext)

            ' SqlBulkCopy takes only a SQL Server connection string.
            Assert.IsType(Of ArgumentException)(run.Failure)
            Assert.Equal($"{schema}.imp_orders", run.Load.TargetTable.FullName)
            Assert.Equal({"1 pen", "2 ink"}, run.Load.Data.Rows.Cast(Of DataRow).Select(Function(r) $"{r("id")} {r("name")}"))
            Assert.Equal("id:integer,name:text (0 rows)", PgTable(schema, "imp_orders"))
        Finally
            Scalar($"drop schema if exists ""{schema}"" cascade")
        End Try
    End Sub

    <Fact>
    Public Sub BulkXml_InfersTheTablesOfTheFileAndCreatesThemWithTheirPrefix()
        Dim schema = $"bulk5_xml_{Guid.NewGuid:N}"
        Dim file = Path.Combine(Directory.CreateTempSubdirectory("bulk5").FullName, "orders.xml")
        IO.File.WriteAllText(file, "<shop><order><id>1</id><name>pen</name></order><order><id>2</id><name>ink</name></order></shop>")
        Try
            Dim run = RunToTheBulkCopy($"[BULK XML] ([File]='{file}', TargetSchema='{schema}', TablePrefix='imp', Connection={PostgresSdl})", New EngineContext)

            Assert.IsType(Of ArgumentException)(run.Failure)
            Assert.Equal({"1 pen", "2 ink"}, run.Load.Data.Rows.Cast(Of DataRow).Select(Function(r) $"{r("id")} {r("name")}"))
            ' The prefix and the table name joined by a space; the types inferred from the values.
            Assert.Equal("id:smallint,name:text (0 rows)", PgTable(schema, "imp order"))
        Finally
            Scalar($"drop schema if exists ""{schema}"" cascade")
        End Try
    End Sub

    <Fact>
    Public Sub BulkJson_ReadsTheItemsOfTheFileAndLoadsThemIntoSqlServer()
        Dim file = Path.Combine(Directory.CreateTempSubdirectory("bulk5").FullName, "orders.json")
        IO.File.WriteAllText(file, "{""items"": [{""id"": 1, ""name"": ""pen""}, {""id"": 2, ""name"": ""ink""}]}")
        Dim action = CType($"[BULK JSON] (TableName='shop.orders', Location='{file}', Path='$.items', [Columns]='id;name')".SydadexDeserialize(Of EngineAction)(), BulkJsonAction)

        ' The table it loads.
        Dim table = action.Table(New TranspileContext)
        Assert.Equal({"1 pen", "2 ink"}, table.Rows.Cast(Of DataRow).Select(Function(r) $"{r("id")} {r("name")}"))
        ' The load takes a SQL Server connection and reaches the server.
        Dim sqlServer = SqlServerSdl.SydadexDeserialize(Of IDataSource)()
        Assert.IsType(Of Microsoft.Data.SqlClient.SqlException)(Record.Exception(Sub() action.Invoke(New EngineContext With {.Connection = sqlServer})).InnerException)
    End Sub

    <Fact>
    Public Sub BulkCsv_AWorkflowStepOnACsvFileLoadsItIntoSqlServer()
        Dim file = Path.Combine(Directory.CreateTempSubdirectory("bulk5").FullName, "orders.csv")
        IO.File.WriteAllText(file, "id,name" & vbLf & "1,pen" & vbLf & "2,ink" & vbLf)
        ' As the program runs a file step (NodeWorkflowFile.ExecuteFromHere).
        Dim wf As New ExecuteWorkflowAction(New Workflow(WorkflowType.File) With {.Path = file})

        Dim bulk = Assert.IsType(Of BulkCsvAction)(wf.SubActions.Single)
        Assert.Equal("BULK orders", bulk.ToString)
        ' The table it loads: named after the file.
        Dim table = wf.Workflow.FileLocation.CsvToDataTable
        Assert.Equal("orders", table.TableName)
        Assert.Equal({"1 pen", "2 ink"}, table.Rows.Cast(Of DataRow).Select(Function(r) $"{r("id")} {r("name")}"))
        Dim sqlServer = SqlServerSdl.SydadexDeserialize(Of IDataSource)()
        Assert.IsType(Of Microsoft.Data.SqlClient.SqlException)(Record.Exception(Sub() wf.Invoke(New EngineContext With {.Connection = sqlServer})).InnerException)
    End Sub

End Class
