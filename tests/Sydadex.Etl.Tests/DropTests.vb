Imports System.IO
Imports Npgsql
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The drops of 009's execution handler (tables, routines, columns, constraints, indexes), run as it runs them: the
''' objects read from the data source's catalogue (GetTableInfo, GetRoutinesInfo), the action executed by the engine of
''' the project on that source (the PostgreSQL of BACKEND_PG) where its SQL takes the source's dialect.
''' </summary>
Public Class DropTests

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

    ''' <summary>A schema of its own for the test, a project on the database and its engine.</summary>
    Private Shared Function Setup(ddl As String, ByRef schema As String, ByRef pg As DataSourcePostgreSql) As EngineContext
        schema = "etl_" & System.Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim cs As New NpgsqlConnectionStringBuilder(PgConnectionString)
        pg = New DataSourcePostgreSql With {.Host = cs.Host, .Port = cs.Port, .Database = cs.Database, .Username = cs.Username, .Password = cs.Password}
        PgScalar($"CREATE SCHEMA {schema};" & ddl.Replace("{s}", schema))
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & System.Guid.NewGuid.ToString("N")))
        Return Proyecto.CreateProject(dir, pg, False).CreateEngineContext(pg)
    End Function

    Private Shared Function Exists(qualifiedName As String) As Boolean
        Return TypeOf PgScalar($"SELECT to_regclass('{qualifiedName}')::text") Is String
    End Function

    <Fact>
    Public Sub DropTables_OnPostgres_DropsTheForeignKeysThatReferThemFirst()
        Dim schema As String = Nothing, pg As DataSourcePostgreSql = Nothing
        Dim engine = Setup("CREATE TABLE {s}.parent (id INT PRIMARY KEY); CREATE TABLE {s}.child (id INT, parent_id INT REFERENCES {s}.parent (id))", schema, pg)
        Try
            Dim parent = pg.GetTableInfo($"{schema}.parent".ToIdentifier)

            engine.Execute(New DropMultipleTablesAction({parent}))

            Assert.False(Exists($"{schema}.parent"))
            Assert.True(Exists($"{schema}.child"))
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

    <Fact>
    Public Sub DropConstraints_OnPostgres_DropsOnlyTheChosenOnes()
        Dim schema As String = Nothing, pg As DataSourcePostgreSql = Nothing
        Dim engine = Setup("CREATE TABLE {s}.items (id INT CONSTRAINT items_pk PRIMARY KEY, code INT CONSTRAINT items_code_uq UNIQUE)", schema, pg)
        Try
            Dim id = $"{schema}.items".ToIdentifier
            Dim table = pg.GetTableInfo(id)

            engine.Execute(New DropTableConstraintsAction(id, table.GetConstraints().Where(Function(c) c.Name = "items_code_uq")))

            Assert.Equal("items_pk", CStr(PgScalar($"SELECT string_agg(conname, ',') FROM pg_constraint WHERE conrelid = '{schema}.items'::regclass")))
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

    ''' <summary>
    ''' Routines, columns and indexes are dropped with T-SQL (brackets, sys views, DROP INDEX .. ON): read from the
    ''' PostgreSQL catalogue, they are checked by the statements the actions hold.
    ''' </summary>
    <Fact>
    Public Sub DropRoutinesColumnsAndIndexes_HoldOneTSqlDropForEachChosenObject()
        Dim schema As String = Nothing, pg As DataSourcePostgreSql = Nothing
        Setup("CREATE FUNCTION {s}.one() RETURNS INT LANGUAGE SQL AS $$ SELECT 1 $$;" &
              "CREATE PROCEDURE {s}.noop() LANGUAGE SQL AS $$ SELECT 1 $$;" &
              "CREATE TABLE {s}.items (id INT, note TEXT, price INT); CREATE INDEX items_price_ix ON {s}.items (price)", schema, pg)
        Try
            Dim routines = pg.GetRoutinesInfo().Where(Function(r) r.SchemaName = schema).OrderBy(Function(r) r.RoutineName).ToList
            Dim drops = New DropMultipleRoutinesAction(routines).SubActions.Select(Function(a) a.ToString).ToList
            Assert.Equal(2, drops.Count)
            Assert.Contains("DROP PROCEDURE", drops(0), StringComparison.OrdinalIgnoreCase)
            Assert.Contains("noop", drops(0))
            Assert.Contains("DROP FUNCTION", drops(1), StringComparison.OrdinalIgnoreCase)
            Assert.Contains("one", drops(1))

            Dim id = $"{schema}.items".ToIdentifier
            Dim table = pg.GetTableInfo(id)
            Dim note = table.GetColumns().Where(Function(c) c.Name = "note").ToList
            Assert.Equal({"note"}, New DropTableColumnsAction(note).SubActions.Select(Function(a) a.ToString))
            Assert.Contains("DROP COLUMN", note.Single.DropSql, StringComparison.OrdinalIgnoreCase)
            Dim indexes = table.GetIndexes().Where(Function(i) i.Name = "items_price_ix")
            Assert.Single(New DropTableIndexesAction(id, indexes).SubActions)
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

End Class
