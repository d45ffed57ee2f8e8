' Runs the RenreVo parser end to end, on one shared script of eleven statements and on small
' scripts. The tests check which statement types ParseScript and a file's Instructions build, and
' the lines those statements record. They also check that RenreVo text parses back to the same
' RenreVo, and what SQL Transpile writes for each dialect. Two tests run the Postgres SQL on the
' server named by the BACKEND_PG environment variable and compare the rows it returns. Most
' comparisons pass both sides through Lf first, so literal vbLf text in the expectations matches
' whatever line ends the writer used.
Imports System.IO
Imports Sydadex.Sql
Imports Npgsql

''' <summary>
''' Scripts through the RenreVo parser as the program reads them (ParseScript, a file's
''' Instructions, ParseSingleSelect): the statements the hooks build, their RenreVo written back,
''' and their SQL in each dialect.
''' </summary>
Public Class RenreVoParserTests

    Private Const Script As String = "select c.Name, sum(o.Total) as Total
from Customers c
inner join Orders o on o.CustomerId = c.Id
left join Regions r on r.Id = c.RegionId
where o.Total > 100 and c.Active = 1
group by c.Name
order by Total desc
create table dbo.Items (Id int not null primary key, Name varchar(50) null, Price decimal(10, 2))
insert into dbo.Items (Id, Name, Price) values (1, 'Pen', 2.5)
update dbo.Items set Price = 3 where Id = 1
delete from dbo.Items where Id = 2 -- a comment
declare @n int = 0
set @n = @n + 1
if @n > 0 print 'positive' else print 'zero'
while @n < 10 set @n = @n + 1
/* an ETL statement */ merge upsert dbo.Target from select Id as #Id, Name from dbo.Source
!Connection(Server = 'localhost', Port = 5432)"

    ''' <summary>The text with LF line ends (the code writes both CRLF and the platform's).</summary>
    Private Shared Function Lf(text As String) As String
        ' Only CRLF pairs are replaced, so a lone CR would stay in the text.
        Return text.Replace(vbCrLf, vbLf)
    End Function

    ''' <summary>
    ''' One type name per statement, in script order. The seven-line select is a single
    ''' UnionStatement, the merge upsert is MergeEtlStm and the closing !Connection line is
    ''' DeclareObjectStm.
    ''' </summary>
    Private Shared ReadOnly Statements As String() = {"UnionStatement", "CreateTable", "InsertStatement", "UpdateStatement", "DeleteStatement",
        "DeclareVariable", "SetVariable", "IfStatement", "WhileStm", "MergeEtlStm", "DeclareObjectStm"}

    <Fact>
    Public Sub Script_IsParsedIntoItsStatements()
        Dim program = Script.ParseScript
        ' The sequences are compared element by element, so both the kinds and their order count.
        ' The line comment after the delete and the block comment before the merge must not become
        ' items of their own.
        Assert.Equal(Statements, program.Items.Select(Function(i) i.GetType.Name))
    End Sub

    <Fact>
    Public Sub File_IsParsedIntoItsStatements_WithTheirPlace()
        ' The Guid keeps runs from sharing a file. Format N writes it as 32 hex digits with no
        ' hyphens, which keeps the file name plain.
        Dim file As New FileInfo(Path.Combine(Path.GetTempPath, $"renrevo-{Guid.NewGuid:N}.sql"))
        ' As an editor saves it: UTF-8 with BOM, CRLF line ends.
        IO.File.WriteAllText(file.FullName, Script.Replace(vbLf, vbCrLf), New Text.UTF8Encoding(True))
        Try
            ' Cast(Of ScriptNode) throws if any item is not a ScriptNode, because Location is read
            ' from ScriptNode.
            Dim items = file.Instructions(New Config).Cast(Of ScriptNode).ToList
            Assert.Equal(Statements, items.Select(Function(i) i.GetType.Name))
            ' Item 1 is the CREATE TABLE. The check shows that Location keeps the file as well as
            ' the line.
            Assert.Equal(file.FullName, items(1).Location.File.FullName)
            Assert.Equal({1, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17}, items.Select(Function(i) i.Location.LineNumber))
        Finally
            ' Runs even when an assertion fails, so the temp file is always removed.
            file.Delete()
        End Try
    End Sub

    <Fact>
    Public Sub RenreVo_IsReadBackToTheSameText()
        ' The raw Script is not expected to match its RenreVo, because keywords are upper-cased
        ' and spaces around operators are dropped (Id = 2 is written Id=2). Writing, parsing and
        ' writing again must give exactly the same text.
        Dim renreVo = Lf(Script.ParseScript.RenreVo)
        Assert.Equal(renreVo, Lf(renreVo.ParseScript.RenreVo))
        ' The WHERE of a DELETE, and no semicolon between the first branch of an IF and its ELSE.
        Assert.Contains("DELETE FROM dbo.Items" & vbLf & "WHERE Id=2", renreVo)
        Assert.Contains("PRINT 'positive'" & vbLf & "ELSE", renreVo)
        ' The # that marks the key column of the merge's source survives in RenreVo.
        Assert.Contains("Id AS #Id", renreVo)
        ' The object declaration is written last, with a space before its parenthesis and none
        ' around each =.
        Assert.EndsWith("!Connection (Server='localhost', Port=5432)", renreVo)
    End Sub

    <Fact>
    Public Sub Script_IsTranspiledToEachDialect()
        ' Distinct keeps ToDictionary from throwing on a duplicate key if two SqlDialect members
        ' share a value. Each entry is every statement of that dialect joined with LF.
        Dim sql = [Enum].GetValues(Of SqlDialect).Distinct.ToDictionary(Function(d) d, Function(d) Lf(String.Join(vbLf, Script.Transpile(d))))
        ' The declared object gives no SQL: ten statements, in script order.
        Assert.Equal(10, Script.Transpile(SqlDialect.SQLServer).Count)

        ' SQL Server brackets the column names, but leaves the table alias o and the function name
        ' sum as they were written.
        Assert.Contains("sum(o.[Total]) AS [Total]", sql(SqlDialect.SQLServer))
        ' The primary key declared on the Id column becomes a named table constraint. Its name is
        ' the words PRIMARY KEY followed by the table name.
        Assert.Contains("CONSTRAINT [PRIMARY KEY dbo.Items] PRIMARY KEY (Id)", sql(SqlDialect.SQLServer))
        ' The ETL merge upsert becomes a standard MERGE over a source named query. It matches on
        ' Id, the column the source select marked with #.
        Assert.Contains("MERGE dbo.Target AS Target" & vbLf & "USING query ON query.Id=Target.Id", sql(SqlDialect.SQLServer))
        ' The one-statement WHILE body is wrapped in a BEGIN block.
        Assert.Contains("WHILE @n<10 BEGIN", sql(SqlDialect.SQLServer))

        ' Postgres quotes the same names with double quotes instead of brackets.
        Assert.Contains("sum(o.""Total"") AS ""Total""", sql(SqlDialect.Postgres))
        Assert.Contains("CONSTRAINT ""PRIMARY KEY dbo.Items""", sql(SqlDialect.Postgres))
        ' Postgres statements end with a semicolon, and no spaces are left after the commas in the
        ' column and value lists.
        Assert.Contains("INSERT INTO dbo.Items(Id,Name,Price) values(1,'Pen',2.5);", sql(SqlDialect.Postgres))

        ' MySql quotes names with backticks.
        Assert.Contains("sum(o.`Total`) AS `Total`", sql(SqlDialect.MySql))
        ' Access nests each join in parentheses around what comes before it and puts each ON
        ' condition in parentheses. The two opening parentheses are for the two joins of the
        ' select.
        Assert.Contains("FROM ((Customers c" & vbLf & "INNER JOIN Orders o ON (o.CustomerId=c.Id))", sql(SqlDialect.Access))
    End Sub

    <Fact>
    Public Sub PostgresSql_OfACreateInsertSelectScript_ReturnsTheRows()
        ' The unique name lets runs share the server without colliding. The name is unquoted in
        ' both the create and the drop, so Postgres folds it to lower case in both and they name
        ' the same table.
        Dim table = $"RenreVoItems{Guid.NewGuid:N}"
        ' Of the three rows, Pen (2.5) and Book (12) pass both the price test and the name list,
        ' while Clip (0.5) fails the price test. The select therefore returns two rows.
        Dim script = $"create table {table} (Id int not null primary key, Name varchar(50) null, Price decimal(10, 2))
insert into {table} (Id, Name, Price) values (1, 'Pen', 2.5)
insert into {table} (Id, Name, Price) values (2, 'Book', 12)
insert into {table} (Id, Name, Price) values (3, 'Clip', 0.5)
select Name, Price from {table} where Price > 1 and Name in ('Pen', 'Book')"
        Dim rows As New List(Of String)
        Using connection As New NpgsqlConnection(Environment.GetEnvironmentVariable("BACKEND_PG"))
            connection.Open()
            Try
                ' Every statement goes through ExecuteReader, even the create and the inserts.
                ' Those return no rows, so only the select adds to the list.
                For Each statement In script.Transpile(SqlDialect.Postgres)
                    Using command As New NpgsqlCommand(statement, connection), reader = command.ExecuteReader()
                        While reader.Read()
                            ' Price is decimal(10, 2), so the values come back with two decimals:
                            ' 2.5 reads as 2.50 and 12 as 12.00.
                            rows.Add($"{reader.GetString(0)} {reader.GetDecimal(1)}")
                        End While
                    End Using
                Next
            Finally
                ' IF EXISTS lets the cleanup run even when the create itself failed. The Finally
                ' drops the table whether or not the statements succeeded.
                Using drop As New NpgsqlCommand($"DROP TABLE IF EXISTS {table}", connection)
                    drop.ExecuteNonQuery()
                End Using
            End Try
        End Using
        ' The select has no ORDER BY, so the rows are sorted here before comparing, which puts
        ' Book before Pen.
        Assert.Equal({"Book 12.00", "Pen 2.50"}, rows.OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub SingleSelect_OverACatalog_TakesItsJoins()
        ' The catalog has two tables, aliased s and c, and a single inner join between them on the
        ' customer id.
        Dim shop As New Catalog With {.Name = "Shop", .Items = New List(Of IBusinessItem)}
        shop.Tables = New List(Of ITable) From {
            New Table With {.TableAlias = "s", .TableName = "dbo.Sales", .Catalog = shop},
            New Table With {.TableAlias = "c", .TableName = "dbo.Customers", .Catalog = shop}}
        shop.Joins = New List(Of IJoin) From {
            New Execution.Join With {.TableAlias1 = "s", .TableAlias2 = "c", .JoinType = JoinType.InnerJoin, .Predicate = "s.CustomerId = c.Id".ToExpression, .Catalog = shop}}
        ' Tables and Joins are set first and Initialize is called after them, before
        ' ParseSingleSelect reads the catalog.
        shop.Initialize()

        ' FROM DATABASE names the catalog instead of a table, and the parser takes the tables and
        ' joins from the catalog passed in.
        Dim query = "SELECT c.Region, SUM(s.Amount) AS Sold FROM DATABASE Shop GROUP BY c.Region".ParseSingleSelect(shop)

        ' A plain column such as c.Region takes its column name as its alias.
        Assert.Equal({"Region", "Sold"}, query.Columns.Select(Function(c) c.Alias))
        Assert.Contains("FROM DATABASE [Shop]", query.RenreVo)
        ' The FROM is made of the catalog's tables and the join between them.
        Assert.Equal("SELECT" & vbLf & vbTab & "c.Region AS Region," & vbLf & vbTab & "SUM(s.Amount) AS Sold" & vbLf &
                     "FROM dbo.Sales s" & vbLf & "INNER JOIN dbo.Customers c ON (s.CustomerId=c.Id)" & vbLf & "GROUP BY c.Region",
                     Lf(query.Transpile(New SharedContext(shop)).Single).Trim)
    End Sub

    <Fact>
    Public Sub SyntaxError_IsReportedWithItsLine()
        ' Call lets an expression that opens with a parenthesis stand as a statement inside the
        ' Sub lambda. The third line has a WHERE with nothing before the =.
        Dim ex = Assert.Throws(Of SyntaxErrorException)(Sub() Call ("select a" & vbLf & "from t" & vbLf & "where = 3").ParseScript)
        ' The message names the token the parser stopped at, and its line.
        Assert.Equal("Line 3: Incorrect syntax near '='", ex.Message)
        ' ErrorLocation holds the line of the token where parsing stopped, counted from 1.
        Assert.Equal(3, ex.ErrorLocation.LineNumber)
    End Sub

    <Fact>
    Public Sub InLists_ConvertStyles_AndBetween_AreReadAsTheirRulesBuildThem()
        ' The third argument of CONVERT is kept. The function name is upper-cased, unlike sum and
        ' iif elsewhere in these tests.
        Dim sql = ("select convert(char(6), x, 2) as c2 from t where a in ('x', 'y') and b not in (1, 2) and d between 1 and 5").TranspileSingle
        Assert.Contains("CONVERT(char(6),x,2) AS c2", sql)
        Assert.Contains("a IN ('x','y')", sql)
        Assert.Contains("b NOT IN (1,2)", sql)
        Assert.Contains("d BETWEEN 1 AND 5", sql)
    End Sub

    <Fact>
    Public Sub IntegersAndIifColumns_AreTranspiled()
        ' The integers' own column list hangs under them, and an IIF value is a column of its own.
        Dim sql = Lf("select c.num, iif(c.num > 2, 1, 0) as big from integers between 0 and 3 c".TranspileSingle)
        ' Spaces around the comparison are dropped, and iif keeps its lower-case name.
        Assert.Contains("iif(c.num>2,1,0) AS big", sql)
        ' The numbers become a derived table made of one SELECT per value joined by UNION ALL, and
        ' the first SELECT names the column num.
        Assert.Contains("(SELECT 0 num" & vbLf & vbTab & "UNION ALL SELECT 1", sql)
    End Sub

    <Fact>
    Public Sub FreeSqlInBackticks_IsPassedOnAsItIs()
        ' The form the CSV views write their rows in.
        Dim script = "sql`SELECT 1 AS a" & vbLf & "UNION ALL SELECT 2`"
        ' The text between the backticks is passed through unchanged, with no semicolon added.
        Assert.Equal("SELECT 1 AS a" & vbLf & "UNION ALL SELECT 2", script.TranspileSingle)
        ' RenreVo keeps the text in its backticks.
        Assert.Contains("`SELECT 1 AS a" & vbLf & "UNION ALL SELECT 2`", script.ParseScript.RenreVo)
    End Sub

    <Fact>
    Public Sub Parentheses_KeepTheirGrouping()
        ' The parentheses around a are redundant. The others change how the expression is grouped.
        Dim script = "select (a + b) * 2 as m, (a) as n from t where x = 1 and (c = 1 or d = 2) and not (e = 1 and f = 2)"
        Dim renreVo = Lf(script.ParseScript.RenreVo)
        Assert.Contains("(a+b)*2 AS m", renreVo)
        Assert.Contains("AND (c=1 OR d=2)", renreVo)
        Assert.Contains("AND NOT (e=1 AND f=2)", renreVo)
        ' Writing, parsing and writing again gives the same text, with the parentheses intact.
        Assert.Equal(renreVo, Lf(renreVo.ParseScript.RenreVo))
        Dim sql = Lf(script.TranspileSingle)
        Assert.Contains("(a+b)*2 AS m", sql)
        ' In SQL the redundant parentheses around a are dropped.
        Assert.Contains(vbTab & "a AS n", sql)
        Assert.Contains("AND (c=1 OR d=2)", sql)
    End Sub

    <Fact>
    Public Sub CreateIndex_IsReadInItsParts()
        Dim script = "create unique index IX_A on dbo.A (x, y desc) include (z) where x > 0" & vbLf & "create index on dbo.B (k)"
        Dim renreVo = Lf(script.ParseScript.RenreVo)
        ' The statements are separated by a blank line. The desc on y is kept in lower case, and
        ' the list items lose their spaces.
        Assert.Equal("CREATE UNIQUE INDEX IX_A ON dbo.A (x,y desc) INCLUDE (z) WHERE x>0" & vbLf & vbLf & "CREATE INDEX ON dbo.B (k)", renreVo)
        ' An index without a name gets the one its table gives it.
        Assert.Equal("CREATE INDEX [INDEX dbo.B(k)] ON dbo.B (k)", script.Transpile(SqlDialect.SQLServer).Last)
    End Sub

    <Fact>
    Public Sub LoggersAndColumnAlterations_AreReadBack()
        ' A logger declaration ending in end; followed by an ALTER TABLE that lists the columns to
        ' add.
        Dim script = "declare default logger dbo.Log (@run int) begin procedure initialization print 'start' end;" & vbLf &
                     "alter table dbo.A (x int, y int)"
        Dim renreVo = Lf(script.ParseScript.RenreVo)
        ' The logger header and its BEGIN PROCEDURE INITIALIZATION block are written on separate
        ' lines.
        Assert.StartsWith("DECLARE DEFAULT LOGGER dbo.Log (@run int)" & vbLf & "BEGIN PROCEDURE INITIALIZATION", renreVo)
        Assert.Contains("ALTER TABLE dbo.A (", renreVo)
        ' Writing, parsing and writing again gives the same text for both statements.
        Assert.Equal(renreVo, Lf(renreVo.ParseScript.RenreVo))
        ' The logger gives no SQL; the columns are added.
        Assert.Equal("ALTER TABLE dbo.A ADD", Lf(script.Transpile(SqlDialect.SQLServer).Single).Split(vbLf).First)
    End Sub

    <Fact>
    Public Sub AnsiMerge_WithItsKeywordsOfSeveralWords_IsReadBack()
        ' The merge clauses are keywords of several words, such as WHEN MATCHED THEN and WHEN NOT
        ' MATCHED THEN.
        Dim script = "merge into dbo.T as t using dbo.S s on t.id = s.id when matched then update set v = s.v " &
                     "when not matched then insert (id, v) values (s.id, s.v)"
        Dim renreVo = Lf(script.ParseScript.RenreVo)
        ' Each clause starts its own line, and the spaces around the ON equality are dropped.
        Assert.StartsWith("MERGE INTO dbo.T AS t" & vbLf & "USING dbo.S s ON t.id=s.id" & vbLf & "WHEN MATCHED THEN UPDATE SET", renreVo)
        Assert.Contains("WHEN NOT MATCHED THEN INSERT (id,v) VALUES (", renreVo)
        ' Writing, parsing and writing again gives the same text.
        Assert.Equal(renreVo, Lf(renreVo.ParseScript.RenreVo))
    End Sub

    <Fact>
    Public Sub TableWithItsColumns_IsASelectOfThem()
        ' The form table dbo.T (a, b) x names a table together with the columns to take from it.
        Dim script = "select * from table dbo.T (a, b) x"
        Assert.Contains("FROM TABLE dbo.T(a,b) x", Lf(script.ParseScript.RenreVo))
        ' In SQL that form becomes a derived table that selects only those columns, under the same
        ' alias.
        Assert.Contains("FROM (SELECT a,b FROM dbo.T) x", Lf(script.TranspileSingle))
    End Sub

    <Fact>
    Public Sub SelectWithoutFrom_MayEndTheInputWithoutItsSemicolon()
        ' The select has no FROM and ends the input without a semicolon. It still parses, and its
        ' SQL ends with a semicolon.
        Assert.Equal("SELECT 'a' AS x,'b' AS y;", "SELECT 'a' AS x, 'b' AS y".TranspileSingle)
        ' Two such selects, the first ending in a semicolon and the second not, give two
        ' statements.
        Assert.Equal({"UnionStatement", "UnionStatement"}, ("SELECT 5 AS five;" & vbLf & "SELECT 6 AS six").ParseScript.Items.Select(Function(i) i.GetType.Name))
        ' Nor its closing parenthesis.
        Assert.Contains("FROM" & vbLf & vbTab & "(SELECT 2 AS b;", Lf("select b from (select 2 b) q".ParseScript.RenreVo))
        ' A statement cut short is still an error, at its last token.
        Assert.Equal("Line 1: Incorrect syntax near 'FROM'", Assert.Throws(Of SyntaxErrorException)(Sub() Call "SELECT 1 AS a FROM".ParseScript).Message)
    End Sub

    <Fact>
    Public Sub MetadataViewForms_AllColumnsAndMore_SemiJoinFilterAndCollateDefault_AreRead()
        ' The forms of ValmeZo's crono$columns, crono$foreign_keys and crono$databaseusers views.
        Dim script = "select *, YES k from a semi join b filter (f = TRUE) x using (id) left join c using (id)" & vbLf &
                     "select 'x' Name collate default from t"
        Dim renreVo = Lf(script.ParseScript.RenreVo)
        ' The semi join is written as SEMI LOOKUP JOIN. TRUE becomes YES, and USING gets the left
        ' table a in front of its column list.
        Assert.Contains("SEMI LOOKUP JOIN b FILTER (f=YES) x USING a(id)", renreVo)
        Assert.Equal(renreVo, Lf(renreVo.ParseScript.RenreVo))
        ' Only the first statement, the select with the joins, is checked.
        Dim sql = Lf(script.Transpile(SqlDialect.SQLServer).First)
        ' YES becomes 1 in SQL. The left join's USING (id) becomes an ON equality that qualifies
        ' id with both tables. The semi join does not appear in the FROM.
        Assert.StartsWith("SELECT" & vbLf & vbTab & "*," & vbLf & vbTab & "1 AS k" & vbLf & "FROM a" & vbLf & "LEFT JOIN c ON (a.id=c.id)", sql)
        ' The semi join becomes an EXISTS over its filtered table instead. There YES becomes 1,
        ' and the row is matched on id.
        Assert.Contains("WHERE EXISTS (SELECT 1 FROM (SELECT * FROM b WHERE f=1) x WHERE a.id=x.id)", sql)
    End Sub

    <Fact>
    Public Sub Combine_OfNamedQueries_IsReadBackAndUnited()
        ' As DatabaseUsersCronoView writes it: the named queries follow the options, with no WITH of their own.
        Dim script = "combine with union all" & vbLf & "[a]]1] as (select n, s from t1)," & vbLf & "[b] as (select n, s from t2)"
        ' Inside brackets, ]] stands for a literal ] in the name. The name is kept in the same
        ' escaped form in RenreVo and in SQL.
        Dim renreVo = Lf(script.ParseScript.RenreVo)
        Assert.StartsWith("COMBINE WITH UNION ALL" & vbLf & "[a]]1] AS (", renreVo)
        Assert.Equal(renreVo, Lf(renreVo.ParseScript.RenreVo))
        Dim sql = Lf(script.TranspileSingle)
        Assert.Contains(") [a]]1]" & vbLf, sql)
        ' The second named query joins the first through UNION ALL.
        Assert.Contains("UNION ALL SELECT n,s" & vbLf, sql)
    End Sub

    ''' <summary>Runs the statements on BACKEND_PG and gives the first column of every row.</summary>
    Private Shared Function PgRows(statements As IEnumerable(Of String)) As List(Of String)
        ' The connection opens once for all the statements. Rows from every statement go into one
        ' list, in the order they were run. Only the first column of each row is kept, turned to
        ' text by ToString.
        Dim rows As New List(Of String)
        Using connection As New NpgsqlConnection(Environment.GetEnvironmentVariable("BACKEND_PG"))
            connection.Open()
            For Each statement In statements
                Using command As New NpgsqlCommand(statement, connection), reader = command.ExecuteReader()
                    While reader.Read()
                        rows.Add(reader.GetValue(0).ToString)
                    End While
                End Using
            Next
        End Using
        Return rows
    End Function

    <Fact>
    Public Sub SelectWithoutFrom_EndsItsStatementWithSemicolon_ButNotInParentheses()
        ' The first statement has a FROM subquery, an IN subquery and an EXISTS subquery, all
        ' three without a FROM of their own. The second holds a scalar subquery and ends in a
        ' semicolon. The third is a bare select.
        Dim script = "select b from (select 2 b) q where b in (select 2 c) and exists (select 1 d)" & vbLf & "select (select 3 a) c;" & vbLf & "select 4 d"
        Dim sql = script.Transpile(SqlDialect.Postgres).ToList
        ' The inner selects must not end with a semicolon, because Postgres rejects a semicolon
        ' inside parentheses.
        Assert.DoesNotContain(";", sql(0))
        ' The scalar subquery has no semicolon. Only the statement itself ends with one.
        Assert.Equal("SELECT (SELECT 3 AS a) AS c;", sql(1))
        ' The first statement gives one row: q holds b=2, 2 is in (2) and the EXISTS is true, so 2
        ' is returned. The other two statements add 3 and 4.
        Assert.Equal({"2", "3", "4"}, PgRows(sql))
        ' A COMBINE WITH UNION ALL branch too.
        Dim combine = "combine with union all [a] as (select n from t1), [b] as (select 5 n)".TranspileSingle
        Assert.Contains("SELECT 5 AS n" & vbLf, Lf(combine))
        ' A COMBINE branch without a FROM gets no semicolon either.
        Assert.DoesNotContain(";", combine)
        ' In RenreVo the first branch of an IF keeps it, before ELSE.
        Dim ifElse = "if @n > 0 select 1 a; else select 2 b;".ParseScript.RenreVo
        ' In RenreVo the first branch of an IF keeps its semicolon before ELSE.
        Assert.Contains("SELECT 1 AS a;" & vbLf & "ELSE", Lf(ifElse))
        Assert.Equal(ifElse, ifElse.ParseScript.RenreVo)
    End Sub

    <Fact>
    Public Sub CombineBy_JoinsTheNamedQueriesOnTheirKey()
        ' The two named queries are joined on n, and the key is coalesced from both. CALCULATE
        ' adds u as s + t. The WHERE on u is written with u replaced by its expression.
        Dim sql = Lf("combine by n [a] as (select n, s from t1), [b] as (select n, t from t2) calculate s + t as u where u > 1".TranspileSingle)
        Assert.Contains("coalesce([a].n,[b].n) AS n," & vbLf & vbTab & "[a].s AS s," & vbLf & vbTab & "[b].t AS t," & vbLf & vbTab & "[a].s+[b].t AS u", sql)
        ' In SQL the condition on u becomes ([a].s+[b].t)>1, with each column qualified by its
        ' named query and the sum in parentheses.
        Assert.Contains("FROM t2) AS [b] ON ([a].n=[b].n)" & vbLf & "WHERE ([a].s+[b].t)>1", sql)
    End Sub

    <Fact>
    Public Sub CollateAfterAColumnAlias_IsWrittenBack()
        Dim script = "select 'b' Name collate ucs_basic, 'a' as x varchar(5) collate ucs_basic"
        Dim renreVo = script.ParseScript.RenreVo
        ' In RenreVo, COLLATE stays after the alias, and the type written after the alias x is
        ' kept.
        Assert.Equal("SELECT 'b' AS Name COLLATE ucs_basic,'a' AS x varchar(5) COLLATE ucs_basic;", renreVo.Trim)
        Assert.Equal(renreVo, renreVo.ParseScript.RenreVo)
        Dim sql = script.Transpile(SqlDialect.Postgres).ToList
        ' In Postgres SQL, COLLATE moves before the alias, and the type on x becomes a cast.
        Assert.Contains("'b' COLLATE ucs_basic AS Name,cast('a' AS varchar(5)) COLLATE ucs_basic AS x", sql.Single)
        ' The statement returns a single row, whose first column is 'b'.
        Assert.Equal({"b"}, PgRows(sql))
    End Sub

End Class
