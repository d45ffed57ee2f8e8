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

    ''' <summary>A catalog "Ventas": sales (the fact table) looking up customers and products.</summary>
    Private Shared Function SalesCatalogContext() As ISharedContext
        Return New TranspileContext With {.Catalogs = {SalesCatalog()}}
    End Function

    Private Shared Function SalesCatalog() As ICatalog
        Dim catalog As New Catalog With {
            .Name = "Ventas",
            .Tables = New List(Of ITable) From {
                New Table With {.TableAlias = "s", .TableName = "dbo.Sales"},
                New Table With {.TableAlias = "c", .TableName = "dbo.Customers"},
                New Table With {.TableAlias = "p", .TableName = "dbo.Products"}},
            .Joins = New List(Of IJoin) From {
                New Execution.Join With {.TableAlias1 = "s", .TableAlias2 = "c", .JoinType = JoinType.InnerJoin, .Predicate = "s.CustomerId = c.Id".ToExpression},
                New Execution.Join With {.TableAlias1 = "s", .TableAlias2 = "p", .JoinType = JoinType.InnerJoin, .Predicate = "s.ProductId = p.Id".ToExpression}}}
        catalog.Initialize()
        Return catalog
    End Function

    <Fact>
    Public Sub DatabaseQuery_IsAnsweredOverTheCatalogOfTheContext()
        Dim query = "SELECT c.Region, p.Family, SUM(s.Amount) AS Sold FROM DATABASE Ventas".ToSydadexConsulta
        ' The catalog's joins are written by the query; the dimensions group it.
        Assert.Equal("SELECT c.Region AS Region, p.Family AS Family, SUM(s.Amount) AS Sold FROM dbo.Sales s " &
                     "INNER JOIN dbo.Customers c ON (s.CustomerId=c.Id) INNER JOIN dbo.Products p ON (s.ProductId=p.Id) " &
                     "GROUP BY c.Region, p.Family",
                     Lines(String.Join(vbCrLf, query.Transpile(SalesCatalogContext()))))
        Dim atomic = query.AtomicQueries.Single
        Assert.Equal({"Region", "Family"}, atomic.DimensionColumnNames)
        Dim diagram = query.AtomicDiagrams.Single
        Assert.Equal("s", diagram.Table.TableAlias)
        Assert.Equal({"c", "p"}, diagram.Paths.Select(Function(d) d.Table.TableAlias).OrderBy(Function(a) a))
    End Sub

    <Fact>
    Public Sub SelectParsedAgainstACatalog_IsAnalysedWithoutTranspilingFirst()
        ' As ValmeZo's cubes ask: catalog.ParseSingleSelect(text).AtomicQueries.
        Dim query = SalesCatalog().ParseSingleSelect("SELECT p.Family, SUM(s.Amount) AS Sold, COUNT(s.Id) AS Lines FROM DATABASE Ventas")
        Dim atomic = query.AtomicQueries.Single
        Assert.Equal({"Family"}, atomic.DimensionColumnNames)
        Assert.Equal({"Sold", "Lines"}, atomic.MeasureColumnNames)
        Assert.Equal("SELECT p.Family AS Family, SUM(s.Amount) AS Sold, COUNT(s.Id) AS Lines FROM dbo.Sales s " &
                     "INNER JOIN dbo.Products p ON (s.ProductId=p.Id) GROUP BY p.Family", Lines(atomic.SQL))
    End Sub

    <Fact>
    Public Sub FiltersOfACatalogQuery_GoToWhereOrHavingAndBringTheirTables()
        Dim sql = Function(text As String) Lines(String.Join(vbCrLf, text.ToSydadexConsulta.Transpile(SalesCatalogContext())))
        ' A filter on a table no column reads brings that table's join.
        Assert.Equal("SELECT c.Region AS Region, SUM(s.Amount) AS Sold FROM dbo.Sales s INNER JOIN dbo.Customers c ON (s.CustomerId=c.Id) " &
                     "INNER JOIN dbo.Products p ON (s.ProductId=p.Id) WHERE p.Family='Toys' GROUP BY c.Region",
                     sql("SELECT c.Region, SUM(s.Amount) AS Sold FROM DATABASE Ventas WHERE p.Family = 'Toys'"))
        ' A filter over a measure is a HAVING, whether written in WHERE or in HAVING.
        Assert.Equal("SELECT c.Region AS Region, SUM(s.Amount) AS Sold FROM dbo.Sales s INNER JOIN dbo.Customers c ON (s.CustomerId=c.Id) " &
                     "WHERE c.Region<>'X' GROUP BY c.Region HAVING SUM(s.Amount)>100",
                     sql("SELECT c.Region, SUM(s.Amount) AS Sold FROM DATABASE Ventas WHERE SUM(s.Amount) > 100 AND c.Region <> 'X'"))
        Assert.EndsWith("GROUP BY c.Region HAVING SUM(s.Amount)>100",
                        sql("SELECT c.Region, SUM(s.Amount) AS Sold FROM DATABASE Ventas HAVING SUM(s.Amount) > 100"))
        ' TOP and ORDER BY go on the outermost select.
        Assert.Equal("SELECT TOP 5 c.Region AS Region, SUM(s.Amount) AS Sold FROM dbo.Sales s INNER JOIN dbo.Customers c ON (s.CustomerId=c.Id) " &
                     "GROUP BY c.Region ORDER BY Sold DESC",
                     sql("SELECT TOP 5 c.Region, SUM(s.Amount) AS Sold FROM DATABASE Ventas ORDER BY Sold DESC"))
    End Sub

    <Fact>
    Public Sub MeasureFilterOverSeveralAtomicQueries_ReadsTheMeasureFromItsQuery()
        Dim query = ("SELECT c.Region, SUM(s.Amount) AS Sold, MAX(c.CreditLimit) AS TopLimit FROM SCHEMA Sales s " &
                     "INNER JOIN Customers c ON s.CustomerId = c.Id WHERE c.Region <> 'X' AND SUM(s.Amount) > 10 GROUP BY c.Region").ToSydadexConsulta
        Dim sql = Lines(String.Join(vbCrLf, query.Transpile(Nothing)))
        ' The dimension filter restricts every atomic query; the measure filter the joined result.
        Assert.Contains("INNER JOIN Customers c ON (s.CustomerId=c.Id) WHERE c.Region<>'X' GROUP BY c.Region )", sql)
        Assert.Contains("FROM Customers c WHERE c.Region<>'X' GROUP BY c.Region )", sql)
        Assert.EndsWith("WHERE Q1.Sold>10", sql)
    End Sub

    <Fact>
    Public Sub Qualify_FiltersTheCandidatesByTheirAliases()
        Dim sql = Lines(String.Join(vbCrLf, ("SELECT c.Region, SUM(s.Amount) AS Sold FROM DATABASE Ventas " &
                                             "QUALIFY ROW_NUMBER() OVER (ORDER BY SUM(s.Amount) DESC) <= 3").ToSydadexConsulta.Transpile(SalesCatalogContext())))
        Assert.StartsWith("SELECT Region, Sold FROM ( SELECT Region, Sold, CASE WHEN ROW_NUMBER() OVER (ORDER BY Sold DESC)<=3 THEN 'YES' END qualified FROM (", sql)
        Assert.EndsWith(") allCandidates ) allRowsQualified WHERE qualified='YES'", sql)
    End Sub

    <Fact>
    Public Sub ColumnOverOtherColumns_IsWrittenWithTheirExpressions()
        Dim sql = Lines(String.Join(vbCrLf, "SELECT c.Region, SUM(s.Amount) AS Sold, COUNT(s.Id) AS Lines, Sold / Lines AS Average FROM DATABASE Ventas".
                                            ToSydadexConsulta.Transpile(SalesCatalogContext())))
        Assert.StartsWith("SELECT c.Region AS Region, SUM(s.Amount) AS Sold, COUNT(s.Id) AS Lines, SUM(s.Amount)/COUNT(s.Id) AS Average FROM dbo.Sales s", sql)
    End Sub

End Class
