Imports Sydadex.Sql

''' <summary>
''' The query analysis job: a select over a star schema (FROM SCHEMA: the catalog is built from the
''' query's own tables and lookup joins) is split into atomic queries, one per central table of its
''' measures, each answered over the diagram from that table; the select then joins them. CHECK
''' SNOWFLAKE prefixes the query with a guard that the joins neither lose nor duplicate rows.
''' </summary>
Public Class QueryAnalysisTests

    Private Const SalesByRegion As String =
        "SELECT c.Region, SUM(s.Amount) AS Sold FROM SCHEMA Sales s INNER JOIN Customers c ON s.CustomerId = c.Id GROUP BY c.Region"

    Private Shared Function Lines(sql As String) As String
        ' One space between tokens, whatever the indentation and line breaks.
        Return String.Join(" ", sql.Split({" "c, vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    <Fact>
    Public Sub OneMeasure_IsOneAtomicQueryOverTheDiagramOfItsCentralTable()
        Dim query = SalesByRegion.ToSydadexConsulta

        Dim atomic = query.AtomicQueries.Single
        Assert.Equal({"Region"}, atomic.DimensionColumnNames)
        Assert.Equal({"Sold"}, atomic.MeasureColumnNames)
        Assert.Equal("SELECT c.Region AS Region, SUM(s.Amount) AS Sold FROM Sales s INNER JOIN Customers c ON (s.CustomerId=c.Id) GROUP BY c.Region",
                     Lines(atomic.SQL))

        ' The diagram is centred on the fact table; the customers hang from it one join away.
        Dim diagram = query.AtomicDiagrams.Single
        Assert.Equal("s", diagram.Table.TableAlias)
        Assert.Equal({"c"}, diagram.Paths.Select(Function(p) p.Table.TableAlias))
        Assert.Equal(1, diagram.Paths.Single.DistanceFromCenter)

        ' With a single atomic query the select is that query.
        Assert.Equal(Lines(atomic.SQL), Lines(String.Join(vbCrLf, query.Transpile(Nothing))))
    End Sub

    <Fact>
    Public Sub DiagramOfACatalogSelect_IsAskedOfItsAtomicQueries()
        Assert.ThrowsAny(Of Exception)(Function() SalesByRegion.ToSydadexConsulta.Diagram)
    End Sub

    <Fact>
    Public Sub MeasuresOfTwoCentralTables_AreTwoAtomicQueriesJoinedOnTheirDimensions()
        Dim query = ("SELECT c.Region, SUM(s.Amount) AS Sold, MAX(c.CreditLimit) AS TopLimit " &
                     "FROM SCHEMA Sales s INNER JOIN Customers c ON s.CustomerId = c.Id GROUP BY c.Region").ToSydadexConsulta

        Dim atomic = query.AtomicQueries.ToList
        Assert.Equal(2, atomic.Count)
        Assert.Equal({"Sold"}, atomic(0).MeasureColumnNames)
        Assert.Equal({"TopLimit"}, atomic(1).MeasureColumnNames)
        Assert.Equal("SELECT c.Region AS Region, MAX(c.CreditLimit) AS TopLimit FROM Customers c GROUP BY c.Region",
                     Lines(atomic(1).SQL))

        ' The diagram covering most tables comes first.
        Assert.Equal({"s", "c"}, query.AtomicDiagrams.Select(Function(d) d.Table.TableAlias))

        Dim sql = Lines(String.Join(vbCrLf, query.Transpile(Nothing)))
        Assert.StartsWith("WITH Q1 AS ( SELECT c.Region AS Region, SUM(s.Amount) AS Sold FROM Sales s", sql)
        Assert.Contains("Q2 AS ( SELECT c.Region AS Region, MAX(c.CreditLimit) AS TopLimit FROM Customers c GROUP BY c.Region )", sql)
        ' Each measure is read from its own atomic query; the shared dimension from either.
        Assert.EndsWith("SELECT coalesce(Q1.Region,Q2.Region) AS Region, Q1.Sold AS Sold, Q2.TopLimit AS TopLimit " &
                        "FROM Q1 LEFT JOIN Q2 ON (Q2.Region=Q1.Region OR (Q1.Region IS NULL AND Q2.Region IS NULL))", sql)
    End Sub

    <Fact>
    Public Sub MeasureWithoutTheDimension_IsCrossJoined()
        Dim query = ("SELECT c.Region, SUM(s.Amount) AS Sold, SUM(f.Amount) AS Refunded FROM SCHEMA Sales s " &
                     "INNER JOIN Customers c ON s.CustomerId = c.Id INNER JOIN Refunds f ON f.CustomerId = c.Id GROUP BY c.Region").ToSydadexConsulta

        ' The refunds are a lookup of the customers here, so the region cannot be reached from them.
        Dim refunds = query.AtomicQueries.Last
        Assert.Empty(refunds.DimensionColumnNames)
        Assert.Equal("SELECT SUM(f.Amount) AS Refunded FROM Refunds f", Lines(refunds.SQL))
        Assert.EndsWith("SELECT Q1.Region AS Region, Q1.Sold AS Sold, Q2.Refunded AS Refunded FROM Q1 CROSS JOIN Q2",
                        Lines(String.Join(vbCrLf, query.Transpile(Nothing))))
    End Sub

    <Fact>
    Public Sub DimensionsOnly_AreReadFromTheTablesThatHoldThem()
        Dim query = "SELECT c.Region FROM SCHEMA Sales s INNER JOIN Customers c ON s.CustomerId = c.Id GROUP BY c.Region".ToSydadexConsulta
        Assert.Empty(query.AtomicQueries)
        Assert.Equal("c", query.AtomicDiagrams.Single.Table.TableAlias)
        Assert.Equal("SELECT c.Region AS Region FROM Customers c GROUP BY c.Region", Lines(String.Join(vbCrLf, query.Transpile(Nothing))))
    End Sub

    <Fact>
    Public Sub CheckSnowflake_GuardsTheJoinsBeforeTheQuery()
        Dim query = "SELECT c.Region, SUM(s.Amount) AS Sold FROM Sales s INNER JOIN Customers c ON s.CustomerId = c.Id CHECK SNOWFLAKE GROUP BY c.Region".ToSydadexConsulta
        Assert.Contains("CHECK SNOWFLAKE", query.RenreVo)
        Dim sql = Lines(String.Join(vbCrLf, query.Transpile(Nothing)))
        ' The joined rows are counted against the main table (the inner join counts a row only when its
        ' key is found), and the query itself follows the guard.
        Assert.StartsWith("IF EXISTS ( SELECT count(*) FROM Sales s LEFT JOIN Customers c ON (s.CustomerId=c.Id) " &
                          "HAVING count(CASE WHEN c.Id IS NOT NULL THEN 1 END) <> (SELECT count(*) FROM Sales s) ) THROW 50001,", sql)
        Assert.EndsWith("SELECT c.Region AS Region, SUM(s.Amount) AS Sold FROM Sales s INNER JOIN Customers c ON (s.CustomerId=c.Id) GROUP BY c.Region", sql)
    End Sub

    <Fact>
    Public Sub CheckSnowflakeWithALimit_AllowsThatManyLostRows()
        Dim query = "SELECT SUM(s.Amount) AS Sold FROM Sales s INNER JOIN Customers c ON s.CustomerId = c.Id CHECK SNOWFLAKE WHEN 1=1 LIMIT 5".ToSydadexConsulta
        Dim sql = Lines(query.SchemaQuery(Nothing))
        Assert.Contains("HAVING (SELECT count(*) FROM Sales s)-count(CASE WHEN c.Id IS NOT NULL THEN 1 END) NOT BETWEEN 0 AND (SELECT CASE WHEN 1=1 THEN 5 ELSE 0 END)", sql)
    End Sub

End Class
