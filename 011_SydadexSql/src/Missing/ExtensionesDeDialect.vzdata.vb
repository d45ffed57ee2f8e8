Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeDialect

    ''' <summary>The dialect keeps extended properties on its objects (CREATE EXTENDED PROPERTY): SQL Server.</summary>
    <Extension> Public Function HasExtendedProperties(dialect As SqlDialect?) As Boolean
        Return dialect = SqlDialect.SQLServer
    End Function

    ''' <summary>
    ''' The dialect has a boolean type with TRUE and FALSE (PostgreSQL and the engines like it); SQL Server and the rest
    ''' write truth as a bit 1/0.
    ''' </summary>
    <Extension> Public Function HasBooleanType(dialect As SqlDialect) As Boolean
        Return dialect = SqlDialect.Postgres OrElse dialect = SqlDialect.Redshift OrElse dialect = SqlDialect.DuckDB OrElse
               dialect = SqlDialect.Snowflake OrElse dialect = SqlDialect.BigQuery OrElse dialect = SqlDialect.Databricks OrElse
               dialect = SqlDialect.MySql
    End Function

End Module
