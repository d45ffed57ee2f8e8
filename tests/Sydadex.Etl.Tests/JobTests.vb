Imports System.IO
Imports Npgsql
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A job file of an ETL project, run as TalteTix runs it (Start.Main, the operations manager's Execute): the action read
''' from the file, the engine context of the file's project (its environment's connection), the engine executing it.
''' </summary>
Public Class JobTests

    Public Sub New()
        ' Loads DralaZa, so its PostgreSQL provider is among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    Private Shared ReadOnly Property PgConnectionString As String
        Get
            Return System.Environment.GetEnvironmentVariable("BACKEND_PG")
        End Get
    End Property

    Private Shared Function PgScalar(sql As String) As Object
        Using cn As New NpgsqlConnection(PgConnectionString)
            cn.Open()
            Using cmd As New NpgsqlCommand(sql, cn)
                Return cmd.ExecuteScalar
            End Using
        End Using
    End Function

    <Fact>
    Public Sub RunJob_OnPostgres_TakesTheConnectionOfTheProjectTheFileIsIn()
        Dim schema = "job_" & System.Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim cs As New NpgsqlConnectionStringBuilder(PgConnectionString)
        Dim pg As New DataSourcePostgreSql With {.Host = cs.Host, .Port = cs.Port, .Database = cs.Database, .Username = cs.Username, .Password = cs.Password}
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & System.Guid.NewGuid.ToString("N")))
        Dim project = Proyecto.CreateProject(dir, pg, False)
        ' The environment's default connection, as the ETL editor's environment panel sets it.
        project.Environment.DefaultConnectionName = project.Connections.Single.Name
        project.TrySave()
        Dim job As New ExecuteSqlCodeAction With {.Code = $"CREATE TABLE {schema}.loaded (id INT)".ToStatements}
        Dim jobFile = New FileInfo(Path.Combine(dir.FullName, "Jobs", "load.job"))
        File.WriteAllText(jobFile.FullName, job.SydadexSerialize)
        PgScalar($"CREATE SCHEMA {schema}")
        Try
            Dim location = jobFile.ToFileLocation
            Dim action = location.SydadexDeserialize(Of EngineAction)
            Dim context = location.EngineContext

            action.Execute(context)

            Assert.Equal(ExecutionStatus.Correct, action.Status)
            Assert.IsType(Of String)(PgScalar($"SELECT to_regclass('{schema}.loaded')::text"))
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

    ''' <summary>The operations manager's Edit: the action read from its file, edited, written back under the file's header.</summary>
    <Fact>
    Public Sub EditJob_WritesTheEditedActionBackUnderTheFilesHeader()
        Dim jobFile = New FileInfo(Path.Combine(Path.GetTempPath(), System.Guid.NewGuid.ToString("N") & ".job"))
        Dim job As New ExecuteSqlCodeAction With {.Code = "SELECT id FROM dbo.daily".ToStatements}
        File.WriteAllText(jobFile.FullName, "---" & vbLf & "owner: night shift" & vbLf & "---" & vbLf & vbLf & job.SydadexSerialize)
        Dim location = jobFile.ToFileLocation

        Dim action = DirectCast(location.SydadexDeserialize(Of EngineAction), ExecuteSqlCodeAction)
        action.Code = "SELECT id FROM dbo.weekly".ToStatements
        location.WriteTextMantainingYaml(action.SydadexSerialize)

        Dim text = File.ReadAllText(jobFile.FullName)
        Assert.StartsWith("---", text)
        Assert.Contains("owner: night shift", text)
        Dim read = DirectCast(location.SydadexDeserialize(Of EngineAction), ExecuteSqlCodeAction)
        Assert.Contains("weekly", String.Join(" ", read.Code.Select(Function(s) s.ToString)))
    End Sub

End Class
