' Runs the database tree's table jobs against a live PostgreSQL server. Setup creates a uniquely
' named schema from the test's DDL and returns a project engine context on it. Each test then
' drops objects, reads row descriptions or moves a row to another parent, and checks the result
' with direct queries through PgScalar. Every test drops its schema with CASCADE in Finally, so
' its objects go away even when an assertion fails. The last test uses no database and only checks
' query validation.
Imports System.IO
Imports Npgsql
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The jobs of 009's database tree nodes (NodoDbTabla and its folders): the table read from the data source's catalogue,
''' the action run by the engine of the project on that source (the PostgreSQL of BACKEND_PG).
''' </summary>
Public Class TableNodeTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test.
    ''' </summary>
    Public Sub New()
        ' Loads DralaZa, so its PostgreSQL provider is among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    ''' <summary>
    ''' Each call opens its own connection. The text may hold several statements separated by
    ''' semicolons, which Setup relies on to create the schema and its objects in one call.
    ''' </summary>
    Private Shared Function PgScalar(sql As String) As Object
        Using cn As New NpgsqlConnection(System.Environment.GetEnvironmentVariable("BACKEND_PG"))
            cn.Open()
            Using cmd As New NpgsqlCommand(sql, cn)
                Return cmd.ExecuteScalar
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The ByRef arguments return the schema name and data source, which the test needs for
    ''' catalogue reads and for the Finally drop. For example, "CREATE TABLE {s}.parent" becomes a
    ''' CREATE TABLE on node_ plus ten hex digits, then .parent.
    ''' </summary>
    Private Shared Function Setup(ddl As String, ByRef schema As String, ByRef pg As DataSourcePostgreSql) As EngineContext
        schema = "node_" & System.Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim cs As New NpgsqlConnectionStringBuilder(System.Environment.GetEnvironmentVariable("BACKEND_PG"))
        pg = New DataSourcePostgreSql With {.Host = cs.Host, .Port = cs.Port, .Database = cs.Database, .Username = cs.Username, .Password = cs.Password}
        ' The schema and its objects exist before the project is created, so the test's catalogue
        ' reads find them.
        PgScalar($"CREATE SCHEMA {schema};" & ddl.Replace("{s}", schema))
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & System.Guid.NewGuid.ToString("N")))
        Return Proyecto.CreateProject(dir, pg, False).CreateEngineContext(pg)
    End Function

    Private Shared Function Exists(qualifiedName As String) As Boolean
        ' to_regclass yields NULL for an unknown name, and ExecuteScalar hands that back as DBNull
        ' rather than a String. The type test is therefore False for a missing relation.
        Return TypeOf PgScalar($"SELECT to_regclass('{qualifiedName}')::text") Is String
    End Function

    <Fact>
    Public Sub DeleteTableOrView_OnPostgres_DropsItAndTheForeignKeysThatReferToTheTable()
        Dim schema As String = Nothing, pg As DataSourcePostgreSql = Nothing
        Dim engine = Setup("CREATE TABLE {s}.parent (id INT PRIMARY KEY); CREATE TABLE {s}.child (id INT, parent_id INT REFERENCES {s}.parent (id));" &
                           "CREATE VIEW {s}.children AS SELECT id FROM {s}.child", schema, pg)
        Try
            ' Table info read from the catalogue is passed to the table drop, while the view is
            ' dropped by its name alone.
            engine.Execute(New DropTableIfExistsAction(pg.GetTableInfo($"{schema}.parent".ToIdentifier)))
            engine.Execute(New DropViewIfExistsAction($"{schema}.children".ToIdentifier))

            Assert.False(Exists($"{schema}.parent"))
            Assert.False(Exists($"{schema}.children"))
            ' The child must survive, so dropping the parent removes the referring foreign key
            ' rather than cascading to the child table.
            Assert.True(Exists($"{schema}.child"))
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

    <Fact>
    Public Sub DeleteForeignKey_OnPostgres_DropsThatConstraintOfItsTable()
        Dim schema As String = Nothing, pg As DataSourcePostgreSql = Nothing
        ' Naming both constraints lets the check compare exact names: after the drop, only
        ' child_pk should remain.
        Dim engine = Setup("CREATE TABLE {s}.parent (id INT PRIMARY KEY); CREATE TABLE {s}.child (id INT CONSTRAINT child_pk PRIMARY KEY, parent_id INT CONSTRAINT child_parent_fk REFERENCES {s}.parent (id))", schema, pg)
        Try
            Dim child = pg.GetTableInfo($"{schema}.child".ToIdentifier)

            ' Single asserts that the child has exactly one foreign key, which is wrapped in a
            ' ForeignKey before the drop.
            engine.Execute(New DropTableConstraintAction(New ForeignKey(child.GetForeignKeys().Single)))

            ' string_agg joins all constraint names left on the table, so a foreign key that was
            ' not dropped would show up as a second name after a comma.
            Assert.Equal("child_pk", CStr(PgScalar($"SELECT string_agg(conname, ',') FROM pg_constraint WHERE conrelid = '{schema}.child'::regclass")))
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

    <Fact>
    Public Sub RowDescriptions_OnPostgres_DescribeEachRowWithTheExpressionAndKeepItsKey()
        Dim schema As String = Nothing, pg As DataSourcePostgreSql = Nothing
        Setup("CREATE TABLE {s}.items (id INT PRIMARY KEY, name TEXT); INSERT INTO {s}.items VALUES (1, 'one'), (2, 'two')", schema, pg)
        Try
            Dim table = pg.GetTableInfo($"{schema}.items".ToIdentifier)
            ' Ordering by description keeps the comparison independent of the order in which the
            ' rows come back.
            Dim rows = table.GetRowDescriptions("name").OrderBy(Function(r) r.Description).ToList

            Assert.Equal({"one", "two"}, rows.Select(Function(r) r.Description))
            ' Every row's key list is expected to hold only the id column.
            Assert.Equal({"id"}, rows(0).PrimaryKeys)
            ' A table with no description expression still lists its rows, undescribed.
            Assert.Equal(2, table.GetRowDescriptions(Nothing).Where(Function(r) r.Description Is Nothing).Count)
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

    ''' <summary>PanelRelationValues: a child row dropped on another parent row gets that parent's key.</summary>
    <Fact>
    Public Sub RelationValues_OnPostgres_MovingARowUnderAnotherParentWritesItsForeignKey()
        Dim schema As String = Nothing, pg As DataSourcePostgreSql = Nothing
        Setup("CREATE TABLE {s}.parent (id INT PRIMARY KEY, name TEXT); INSERT INTO {s}.parent VALUES (1, 'a'), (2, 'b');" &
              "CREATE TABLE {s}.child (id INT PRIMARY KEY, parent_id INT REFERENCES {s}.parent (id)); INSERT INTO {s}.child VALUES (10, 1)", schema, pg)
        Try
            ' The key comes from the child's catalogue entry. Its Table and ReferencedTableName
            ' then choose which two tables are read.
            Dim fk = New ForeignKey(pg.GetTableInfo($"{schema}.child".ToIdentifier).GetForeignKeys().Single)
            ' As the panel reads them: the tables named by the key (bracketed), their rows described.
            Dim children = pg.GetTableInfo(fk.Table, Nothing).GetRowDescriptions(Nothing)
            Dim parents = pg.GetTableInfo(fk.ReferencedTableName.ToIdentifier, Nothing).GetRowDescriptions("name")
            ' Links each child row to its parent by key value. Child 10 holds parent_id 1, so its
            ' parent should be the row described as a.
            fk.SetDescriptionRelations(parents, children)
            Assert.Equal("a", children.Single.ParentRow.Description)

            ' Moving the row under the parent described as b (id 2) should write 2 into the
            ' child's parent_id in the database.
            children.Single.UpdateParent(pg, parents.Single(Function(r) r.Description = "b"), fk)

            Assert.Equal(2, CInt(PgScalar($"SELECT parent_id FROM {schema}.child WHERE id = 10")))
        Finally
            PgScalar($"DROP SCHEMA IF EXISTS {schema} CASCADE")
        End Try
    End Sub

    ''' <summary>The report panels check their query before they run or save it.</summary>
    <Fact>
    Public Sub CheckIsValidRenreVo_KeepsTheParserErrorOfABadQuery()
        ' Only the Query sentence type is checked, and no database is involved.
        Dim options As New RenreVoValidationOptions With {.SentenceType = RenreVoValidationType.Query}

        Assert.True("SELECT 1 AS a".CheckIsValidRenreVo(options).IsValid)
        Dim bad = "SELECT FROM WHERE".CheckIsValidRenreVo(options)
        Assert.False(bad.IsValid)
        ' A failed check must also carry a message, not only IsValid False.
        Assert.NotNull(bad.Message)
    End Sub

End Class
