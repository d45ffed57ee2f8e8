Imports Sydadex.Sql

''' <summary>
''' The dialects that have SQL of their own in the views and type mappings (the cases of
''' DialectSydadexView.GetRenreVo); any other dialect falls back to SQL Server's.
''' </summary>
Public NotInheritable Class Dialect

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property SupportedDialects As IEnumerable(Of SqlDialect) = {
        SqlDialect.SqlServer, SqlDialect.Fabric, SqlDialect.Postgres, SqlDialect.Redshift,
        SqlDialect.Databricks, SqlDialect.Snowflake, SqlDialect.DuckDb, SqlDialect.BigQuery}

End Class
