Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeDialect

    ''' <summary>The dialect calls a stored procedure as CALL name(parameters); SQL Server and the rest write EXECUTE name parameters.</summary>
    <Extension> Public Function CallsProcedures(dialect As SqlDialect) As Boolean
        Return dialect = SqlDialect.Postgres OrElse dialect = SqlDialect.Redshift OrElse dialect = SqlDialect.MySql OrElse
               dialect = SqlDialect.Oracle OrElse dialect = SqlDialect.Snowflake OrElse dialect = SqlDialect.BigQuery OrElse
               dialect = SqlDialect.Databricks
    End Function

End Module
