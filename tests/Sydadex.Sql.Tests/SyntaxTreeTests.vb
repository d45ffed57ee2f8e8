' Checks the syntax tree that ParseScript and ToInstruction build. Each statement knows its
' starting line and its nested statements, and those point back through Parent. Other tests check
' the SQL that Transpile writes for procedures, plain selects and IN subqueries, and the literals
' Expression.Create makes from values. The last check parses every .sql resource embedded in the
' library, transpiles each statement and round-trips the whole script through RenreVo.
Imports Sydadex.Sql

''' <summary>
''' The syntax tree the parser builds: statements know where they start and what they hold, and a
''' tree written back as RenreVo keeps what the script said.
''' </summary>
Public Class SyntaxTreeTests

    <Fact>
    Public Sub Statements_KnowTheirLineAndTheStatementsInside()
        Dim script = "SELECT 1 AS a;" & vbLf &
                     "SELECT 2 AS b;" & vbLf & vbLf &
                     "declare @n int = 0" & vbLf &
                     "if @n > 0 print 'positive' else print 'zero'" & vbLf &
                     "while @n < 10 set @n = @n + 1"
        Dim statements = script.ParseScript.Items.Cast(Of IStatement).ToList
        Assert.Equal({1, 2, 4, 5, 6}, statements.Select(Function(s) s.StatmentTextPosition.LineNumber))
        ' The IF holds its two branches, the WHILE holds its one body, and a plain select holds
        ' none.
        Assert.Equal(2, statements(3).SubInstrucciones.Count)
        Assert.All(statements(3).SubInstrucciones, Sub(s) Assert.Same(statements(3), s.Parent))
        Assert.Single(statements(4).SubInstrucciones)
        Assert.Empty(statements(0).SubInstrucciones)
    End Sub

    <Fact>
    Public Sub BusinessKeyMark_IsWrittenBackInRenreVoOnly()
        ' ToInstruction parses a single statement. The # marks Code as a business key column.
        Dim table = CType("CREATE TABLE dbo.Items (#Code varchar(10) NOT NULL, Name varchar(50) NULL)".ToInstruction, IStatement)
        Assert.Contains("#Code varchar(10) NOT NULL", table.RenreVo)
        Dim sql = String.Join(vbLf, table.Transpile())
        Assert.Contains("Code varchar(10) NOT NULL", sql)
        ' The mark is dropped from the SQL.
        Assert.DoesNotContain("#", sql)
    End Sub

    <Fact>
    Public Sub ExpressionOfAValue_IsTheLiteralOfItsType()
        Dim config As New Config
        ' Strings become quoted literals with each apostrophe doubled.
        Assert.Equal("'O''Neil'", Expression.Create("O'Neil").Code(config).SQL)
        Assert.Equal("42", Expression.Create(42).Code(config).SQL)
        ' Nothing becomes the NULL literal.
        Assert.Equal("NULL", Expression.Create(Nothing).Code(config).SQL)
        Dim expr = Expression.Create(1)
        ' Given an expression, Create returns that same instance instead of wrapping it.
        Assert.Same(expr, Expression.Create(expr))
    End Sub

    <Fact>
    Public Sub CreateProcedure_IsWrittenWithItsHeaderAndBody()
        Dim script = "create or alter main procedure dbo.P (@a int, @b varchar(10) = 'x') without logger as " &
                     "begin select 1 as one; update dbo.Items set Price = @a where Id = 1; end;"
        Dim statement = script.ToInstruction
        Dim procedure = CType(statement, ICreateProcedure)
        Assert.True(procedure.IsMain)
        Assert.Equal("dbo.P", procedure.CreateProcedureName)
        Assert.StartsWith("CREATE OR ALTER MAIN PROCEDURE dbo.P(@a int, @b varchar(10)='x') WITHOUT LOGGER AS", statement.RenreVo)
        ' CRLF ends are changed to LF before the text is compared.
        Dim sql = String.Join(vbLf, statement.Transpile()).Replace(vbCrLf, vbLf)
        ' MAIN and WITHOUT LOGGER are RenreVo's own.
        Assert.StartsWith("CREATE OR ALTER PROCEDURE dbo.P(@a int, @b varchar(10)='x') AS" & vbLf & "BEGIN", sql)
        Assert.Contains("UPDATE dbo.Items SET", sql)
        ' TrimEnd allows trailing line breaks after END.
        Assert.EndsWith("END", sql.TrimEnd)
    End Sub

    <Fact>
    Public Sub PlainSelect_KeepsItsOrderBy()
        Assert.Equal("SELECT a" & vbLf & "FROM t" & vbLf & "ORDER BY a DESC",
                     String.Join(vbLf, "select a from t order by a desc".ToInstruction.Transpile()).Replace(vbCrLf, vbLf).TrimEnd)
    End Sub

    <Fact>
    Public Sub InSubquery_BecomesAnExistsThatNamesTheOuterColumn()
        ' Unqualified, "b" inside the EXISTS would be the subquery's own b and the condition always true.
        Dim sql = String.Join(vbLf, "select a from dbo.t where b in (select b from u)".ToInstruction.Transpile())
        ' The IN becomes an EXISTS over the subquery, aliased subquery1. The outer b is qualified
        ' by the table name t, without its dbo schema.
        Assert.Contains("subquery1 WHERE t.b=subquery1.b)", sql)
        sql = String.Join(vbLf, "select x.a from t x where x.b not in (select b from u)".ToInstruction.Transpile())
        Assert.Contains("NOT EXISTS (SELECT 1 FROM (", sql)
        ' With an alias in the outer query, the outer column is qualified by the alias x instead.
        Assert.Contains("subquery1 WHERE x.b=subquery1.b)", sql)
    End Sub

    <Fact>
    Public Sub EveryEmbeddedScript_ParsesTranspilesAndIsWrittenBackTheSame()
        Dim assembly = GetType(ScriptNode).Assembly
        ' Takes every resource whose name ends in .sql, in any letter case.
        Dim scripts = assembly.GetManifestResourceNames.Where(Function(n) n.EndsWith(".sql", StringComparison.OrdinalIgnoreCase)).ToList
        ' Fails if no resources are found, so the loop cannot pass by checking nothing.
        Assert.NotEmpty(scripts)
        For Each name In scripts
            Dim text As String
            Using reader As New IO.StreamReader(assembly.GetManifestResourceStream(name))
                text = reader.ReadToEnd
            End Using
            Dim program = text.ParseScript
            ' The resource name is the failure message, so a failure shows which script broke.
            Assert.True(program.Items.Any, name)
            ' Every item must transpile to at least one SQL string.
            Assert.All(program.Items, Sub(i) Assert.NotEmpty(i.Transpile()))
            Dim renreVo = program.RenreVo
            Assert.Equal(renreVo, renreVo.ParseScript.RenreVo)
        Next
    End Sub

    <Fact>
    Public Sub WindowFunction_KeepsItsOverClause()
        Dim statement = "SELECT a, ROW_NUMBER() OVER (PARTITION BY b, d ORDER BY c DESC) AS rn FROM t".ToInstruction
        Assert.Contains("ROW_NUMBER() OVER (PARTITION BY b,d ORDER BY c DESC) AS rn", statement.RenreVo)
        Assert.Contains("ROW_NUMBER() OVER (PARTITION BY b,d ORDER BY c DESC) AS rn", String.Join(vbLf, statement.Transpile()))
    End Sub

End Class
