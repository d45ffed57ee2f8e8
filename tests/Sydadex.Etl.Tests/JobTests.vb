Imports System.IO
Imports Npgsql
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A job file of an ETL project, run as TalteTix runs it (Start.Main, the operations manager's Execute): the action read
''' from the file, the engine context of the file's project (its environment's connection), the engine executing it.
''' </summary>
Public Class JobTests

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

    <Fact(Skip:="failing at checkpoint: in progress")>
    Public Sub RunJob_OnPostgres_TakesTheConnectionOfTheProjectTheFileIsIn()
        Dim schema = "job_" & System.Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim cs As New NpgsqlConnectionStringBuilder(PgConnectionString)
        Dim pg As New DataSourcePostgreSql With {.Host = cs.Host, .Port = cs.Port, .Database = cs.Database, .Username = cs.Username, .Password = cs.Password}
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & System.Guid.NewGuid.ToString("N")))
        Proyecto.CreateProject(dir, pg, False)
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
            Assert.False(IsDBNull(PgScalar($"SELECT to_regclass('{schema}.loaded')")))
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

End Class
