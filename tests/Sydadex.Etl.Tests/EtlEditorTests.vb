Imports System.IO
Imports Npgsql
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The engine calls under the ETL editor's commands (009 can't run here, WPF): what its panels hand the project's engine.
''' </summary>
Public Class EtlEditorTests

    Public Sub New()
        ' Loads DralaZa, so its PostgreSQL provider is among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    Private Shared Sub Pg(sql As String)
        Using cn As New NpgsqlConnection(System.Environment.GetEnvironmentVariable("BACKEND_PG"))
            cn.Open()
            Using cmd As New NpgsqlCommand(sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reports (MainViewModel.OpenReportCommand -> PanelReport.ExecuteQuery): the report's code run as an
    ''' ExecuteSydadexEtlCodeAction on the engine context of the project; the panel shows its first table.
    ''' </summary>
    <Fact>
    Public Sub Report_RunsItsQueryOnTheProjectsConnection_AndKeepsTheResultTable()
        Dim schema = "rep_" & System.Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim cs As New NpgsqlConnectionStringBuilder(System.Environment.GetEnvironmentVariable("BACKEND_PG"))
        Dim pgSource As New DataSourcePostgreSql With {.Host = cs.Host, .Port = cs.Port, .Database = cs.Database, .Username = cs.Username, .Password = cs.Password}
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & System.Guid.NewGuid.ToString("N")))
        Dim project = Proyecto.CreateProject(dir, pgSource, False)
        ' The connection chosen in the editor's connections button (RibbonButtonConnections).
        project.CurrentConnection = project.Connections.Single
        Pg($"CREATE SCHEMA {schema}; CREATE TABLE {schema}.sales (region TEXT, amount INT);
             INSERT INTO {schema}.sales VALUES ('north', 5), ('north', 7), ('south', 3)")
        Try
            Dim report As New ExecuteSydadexEtlCodeAction($"SELECT region, SUM(amount) AS total FROM {schema}.sales GROUP BY region ORDER BY region", "Report")

            project.CreateEngineContext().Execute(report)

            Assert.Equal(ExecutionStatus.Correct, report.Status)
            Dim table = Assert.Single(report.Tables)
            Assert.Equal(2, table.Rows.Count)
            Assert.Equal("north", CStr(table.Rows(0)("region")))
            Assert.Equal(12L, System.Convert.ToInt64(table.Rows(0)("total")))
        Finally
            Pg($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

    ''' <summary>
    ''' Save of a new SQL tab (FileViewModel.Guardar -> GuardarComo, then Proyecto.IncludeFile): the file joins the
    ''' project at once, so its table is found (the Tables view) without reading the project again, and stays after a read.
    ''' </summary>
    <Fact>
    Public Sub SaveNewSqlFile_IncludesItInTheProject_AndItsTableIsFound()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & System.Guid.NewGuid.ToString("N")))
        Dim project = Proyecto.CreateProject(dir, Nothing, False)
        Dim saved As New FileInfo(Path.Combine(dir.FullName, "Models", "dbo.Orders.sql"))
        saved.Directory.Create()
        File.WriteAllText(saved.FullName, "CREATE TABLE dbo.Orders (Id INT)")

        project.IncludeFile(saved)

        Assert.IsType(Of TableStatementInfo)(project.FindTableOrViewByName("dbo.Orders"))
        Assert.IsType(Of TableStatementInfo)(Proyecto.Read(dir).FindTableOrViewByName("dbo.Orders"))
    End Sub

    ''' <summary>
    ''' New export job (folder command New > Export job: ExtensionesDeDirectoryInfo.NewExportJob writes the job), then the
    ''' jobs tree (NodeJobs.NodeGenerator) reads the file back as an EngineAction to pick the node of an export job.
    ''' </summary>
    <Fact>
    Public Sub NewExportJob_IsReadBackByTheJobsTreeAsTheExportJobOfItsName()
        Dim jobFile As New FileInfo(Path.Combine(Path.GetTempPath(), "Sales" & System.Guid.NewGuid.ToString("N") & ".job"))
        Dim job As New ExportJobAction With {.Name = jobFile.NameWithoutExtension}
        Sql.ExtensionesDeFileInfo.WriteText(jobFile, job.SydadexSerialize)

        Dim read = jobFile.TryCronoDeserialize(Of EngineAction)()

        Dim export = Assert.IsType(Of ExportJobAction)(read)
        Assert.Equal(jobFile.NameWithoutExtension, export.Name)
    End Sub

End Class
