' Checks the built-in views: each renders SQL for a TranspileContext, either as a fixed embedded
' script, as a script picked by the context's fallback dialect, as rows turned into SQL, or as a
' catalogue of all views whose rows are queued on the context for the engine to load.
Imports System.Reflection
Imports Sydadex.Sql

Public Class CronoViewTests

    <Fact>
    Public Sub EveryEmbeddedScriptTheViewsReadIsShipped()
        ' Reads every public static property of EmbeddedResources and collects the names whose
        ' script is null, empty or blank.
        Dim missing = GetType(EmbeddedResources).GetProperties(BindingFlags.Public Or BindingFlags.Static).
            Where(Function(p) String.IsNullOrWhiteSpace(CStr(p.GetValue(Nothing)))).
            Select(Function(p) p.Name).ToList
        Assert.Empty(missing)
    End Sub

    <Fact>
    Public Sub ScriptView_ReturnsItsEmbeddedScript()
        Dim weeks = New WeeksCronoView().RenreVo(New TranspileContext)
        Assert.Equal(EmbeddedResources.Weeks, weeks)
        Assert.Contains("IsoWeekNumberCode", weeks)
    End Sub

    <Fact>
    Public Sub DialectView_ChoosesTheScriptOfTheContextDialect()
        Dim snowflake As New TranspileContext With {.FallbackSqlDialect = SqlDialect.Snowflake}
        Assert.Equal(EmbeddedResources.SnowflakeSchemas, New SchemasCronoView().RenreVo(snowflake))
        ' A default context gets the general schemas script, not the dialect-specific one.
        Assert.Equal(EmbeddedResources.Schemas, New SchemasCronoView().RenreVo(New TranspileContext))
        Dim postgres As New TranspileContext With {.FallbackSqlDialect = SqlDialect.Postgres}
        Assert.Contains("pg_database", New DatabasesCronoView().RenreVo(postgres))
        Assert.Contains("sys.databases", New DatabasesCronoView().RenreVo(New TranspileContext))
    End Sub

    <Fact>
    Public Sub CsvView_TurnsItsRowsIntoSql()
        Dim months = New MonthsCronoView().RenreVo(New TranspileContext)
        ' The rendered text opens with the sql` prefix rather than a plain SELECT.
        Assert.StartsWith("sql`", months)
        Assert.Contains("septiembre", months)
    End Sub

    <Fact>
    Public Sub CronoViewsView_ListsEveryViewWithItsKind()
        Dim request As New TranspileContext
        Dim view As New CronoViewsCronoView
        Dim sql = view.RenreVo(request)
        ' The rows are left for the engine to load under the name the SQL reads.
        Dim pending = Assert.Single(request.PendingBulks)
        Assert.Same(view, pending.Table)
        ' The returned SQL only selects from the materialized name; the rows reach that name
        ' through the pending bulk.
        Assert.Equal($"SELECT * FROM {pending.MaterializedName}", sql)

        Dim rows = view.Table(request).Rows.Cast(Of DataRow).ToList
        Dim weeks = rows.Single(Function(r) CStr(r("view_name")) = "weeks")
        Assert.Equal("crono", CStr(weeks("schema_name")))
        Assert.Equal("Calendar", CStr(weeks("category")))
        Assert.True(CBool(weeks("is_stable")))
        Dim schemas = rows.Single(Function(r) CStr(r("view_name")) = "schemas")
        Assert.Equal("MetadataDatabase", CStr(schemas("category")))
        Assert.False(CBool(schemas("is_stable")))
        ' The row count equals the number of concrete ICronoView types in the assembly, so each
        ' new view class adds one row.
        Assert.Equal(GetType(ICronoView).Assembly.GetTypes.Count(Function(t) GetType(ICronoView).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso Not t.IsInterface), rows.Count)
    End Sub

End Class
