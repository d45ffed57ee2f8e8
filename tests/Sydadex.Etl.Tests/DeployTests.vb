' Builds ETL projects in temp folders and checks how they deploy: the order and T-SQL of the
' deploy steps, which calls a partial run of a main procedure includes, and a real deploy on the
' PostgreSQL server named by BACKEND_PG. NewFolder and WriteScript lay out the project files.
' Proyecto.Read indexes them, and the actions are then built from the project it returns. Postgres
' and PgScalar take their connection from the same variable, so the data source under test and the
' checking queries reach one database.
Imports System.IO
Imports Npgsql
Imports ValmeZo

''' <summary>
''' Deploying a project and running its procedures. SQL Server can't be had here: what speaks only T-SQL is checked by
''' the SQL it produces; what takes the data source's dialect runs on the PostgreSQL of BACKEND_PG (.ci/run).
''' </summary>
Public Class DeployTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test in the class.
    ''' </summary>
    Public Sub New()
        ' Loads DralaZa, so its PostgreSQL provider is among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    Private Shared Function NewFolder() As DirectoryInfo
        ' The "N" format gives 32 hex digits without hyphens, so each test gets a folder of its
        ' own and never sees another test's files.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & System.Guid.NewGuid.ToString("N")))
    End Function

    Private Shared Sub WriteScript(dir As DirectoryInfo, relativePath As String, code As String)
        Dim fi As New FileInfo(Path.Combine(dir.FullName, relativePath))
        ' Creates folders such as Models or Procedures when the relative path names them. It does
        ' nothing when they already exist.
        fi.Directory.Create()
        File.WriteAllText(fi.FullName, code)
    End Sub

    Private Shared ReadOnly Property PgConnectionString As String
        Get
            ' Returns Nothing when the variable is not set.
            Return System.Environment.GetEnvironmentVariable("BACKEND_PG")
        End Get
    End Property

    Private Shared Function Postgres() As DataSourcePostgreSql
        ' Splits the connection string so the data source gets the host, port, database and
        ' credentials as separate properties.
        Dim cs As New NpgsqlConnectionStringBuilder(PgConnectionString)
        Return New DataSourcePostgreSql With {.Host = cs.Host, .Port = cs.Port, .Database = cs.Database,
                                              .Username = cs.Username, .Password = cs.Password}
    End Function

    ''' <summary>
    ''' Each call opens its own connection. ExecuteScalar returns the first column of the first row,
    ''' or Nothing when the statement yields no rows.
    ''' </summary>
    Private Shared Function PgScalar(sql As String) As Object
        Using cn As New NpgsqlConnection(PgConnectionString)
            cn.Open()
            Using cmd As New NpgsqlCommand(sql, cn)
                Return cmd.ExecuteScalar
            End Using
        End Using
    End Function

    <Fact>
    Public Sub DeployProject_PutsEachStatementInItsPhase_AndWritesTSql()
        Dim dir = NewFolder()
        Dim sqlServer As New DatasourceSqlServer With {.Server = "localhost", .DatabaseName = "etl"}
        ' This SQL Server source is never connected to. It only sets the dialect that
        ' CreateEngineContext and Transpile use.
        Proyecto.CreateProject(dir, sqlServer, False)
        ' The files sort in the reverse of the order the statements need.
        WriteScript(dir, "Models/a.sql", "INSERT INTO dbo.Customers (Id) VALUES (1)")
        WriteScript(dir, "Models/b.sql", "CREATE PROCEDURE dbo.LoadCustomers AS" & vbLf & "BEGIN" & vbLf & "PRINT 'loading'" & vbLf & "END")
        WriteScript(dir, "Models/c.sql", "CREATE VIEW dbo.VCustomers AS SELECT Id FROM dbo.Customers")
        WriteScript(dir, "Models/d.sql", "CREATE INDEX IX_Customers ON dbo.Customers (Id)")
        WriteScript(dir, "Models/e.sql", "CREATE TABLE dbo.Customers (Id INT)")
        ' Read comes after all five scripts are written, so the deploy action sees every Models
        ' file.
        Dim project = Proyecto.Read(dir)
        Dim engine = project.CreateEngineContext(sqlServer)

        ' Each step runs ExecuteInstructionAction(statement): its Instruction is what the engine sends.
        Dim statements = New DeployProjectAction(project).SubActions.
            SelectMany(Function(stepAction) stepAction.SubActions).
            Select(Function(a) CType(CObj(a).Instruction, Sql.IStatement)).ToList
        ' A statement may transpile to several lines. Joining them gives one string per step, so
        ' the positions line up with expected.
        Dim tsql = statements.Select(Function(s) String.Join(vbLf, s.Transpile(engine))).ToList

        ' Procedures\Initialization.sql (CREATE SCHEMA audit) first, the INSERT last.
        Dim expected = {"CREATE SCHEMA", "CREATE TABLE", "CREATE INDEX", "CREATE VIEW", "CREATE PROCEDURE", "INSERT INTO"}
        ' By file name, a to e give INSERT, PROCEDURE, VIEW, INDEX, TABLE. Expected has TABLE,
        ' INDEX, VIEW, PROCEDURE, INSERT after the schema, so a match shows the steps are ordered
        ' by statement kind, not by file name. The count check makes the loop cover every step.
        Assert.Equal(expected.Length, tsql.Count)
        For i = 0 To expected.Length - 1
            ' Contains ignores case and pins only the statement kind, not the exact T-SQL text.
            Assert.Contains(expected(i), tsql(i), StringComparison.OrdinalIgnoreCase)
        Next
    End Sub

    <Fact>
    Public Sub ExecuteChildrenProcedures_RunsTheCallsFromTheGivenOneOnward()
        Dim dir = NewFolder()
        Proyecto.CreateProject(dir, Nothing, False)
        ' MAIN marks Orchestrate as the main procedure, which IsMain confirms. Its body calls A, B
        ' and C in that order.
        WriteScript(dir, "Procedures/dbo.Orchestrate.sql", "CREATE MAIN PROCEDURE dbo.Orchestrate AS" & vbLf & "BEGIN" & vbLf &
                    "EXEC dbo.A" & vbLf & "EXEC dbo.B" & vbLf & "EXEC dbo.C" & vbLf & "END")
        For Each procName As String In {"A", "B", "C"}
            WriteScript(dir, $"Procedures/dbo.{procName}.sql", $"CREATE PROCEDURE dbo.{procName} AS" & vbLf & "BEGIN" & vbLf & $"PRINT '{procName}'" & vbLf & "END")
        Next
        Dim project = Proyecto.Read(dir)
        Dim main = project.BuscarProcedimiento("dbo.Orchestrate")

        Dim fromB = New ExecuteChildrenProceduresAction(main, project.BuscarProcedimiento("dbo.B"))

        Assert.True(main.IsMain)
        ' A comes before B in the body and is left out, while C follows B and is kept. Each
        ' sub-action's ToString gives the procedure name.
        Assert.Equal({"dbo.B", "dbo.C"}, fromB.SubActions.Select(Function(a) a.ToString))
        ' With no main procedure, the constructor throws CronoException.
        Assert.Throws(Of Sql.CronoException)(Function() New ExecuteChildrenProceduresAction(Nothing, main))
    End Sub

    <Fact>
    Public Sub DeployProject_OnPostgres_CreatesTheObjectsAndLoadsTheData()
        ' Ten hex digits of a new Guid give a short schema name that repeated runs don't share.
        Dim schema = "etl_" & System.Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim pg = Postgres()
        Dim dir = NewFolder()
        Proyecto.CreateProject(dir, pg, False)
        ' CREATE SCHEMA comes out in T-SQL whatever the dialect: the schema is made beforehand, the init script left empty.
        WriteScript(dir, "Procedures/Initialization.sql", "-- the schema is created by the test")
        ' Alphabetically, data.sql comes before table.sql, so running by file name would insert
        ' before the table exists. The deploy must still create the table first.
        WriteScript(dir, "Models/data.sql", $"INSERT INTO {schema}.customers (id, name) VALUES (1, 'Ann')")
        WriteScript(dir, "Models/view.sql", $"CREATE VIEW {schema}.vcustomers AS SELECT id, name FROM {schema}.customers")
        WriteScript(dir, "Models/table.sql", $"CREATE TABLE {schema}.customers (id INT, name VARCHAR(20))")
        Dim project = Proyecto.Read(dir)
        ' The schema is made after Read and before Execute. Everything the test creates lives
        ' inside it, so the CASCADE drop in Finally removes the table and the view together.
        PgScalar($"CREATE SCHEMA {schema}")
        Try
            project.CreateEngineContext(pg).Execute(New DeployProjectAction(project))

            ' Reading through the view checks the table, the view and the inserted row with a
            ' single query. A missing row comes back as Nothing and fails the comparison.
            Assert.Equal("Ann", CStr(PgScalar($"SELECT name FROM {schema}.vcustomers WHERE id = 1")))
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

End Class
