Imports System.Text.Json.Serialization
Imports Sydadex.Command
Imports Sydadex.Sql

''' <summary>
''' Stored JSON carries these "type" tags. A derived class missing from this list cannot
''' round-trip, and renaming a tag breaks JSON that is already saved.
''' </summary>
<JsonNamingCamelCasePolicy>
<JsonPolymorphic(TypeDiscriminatorPropertyName:="type")>
<JsonDerivedType(GetType(DatasourceNamed), "named")>
<JsonDerivedType(GetType(DataSourcePostgreSql), "postgresql")>
<JsonDerivedType(GetType(DataSourceRedshift), "redshift")>
<JsonDerivedType(GetType(DataSourceBigQuery), "bigquery")>
<JsonDerivedType(GetType(DataSourceSnowflake), "snowflake")>
<JsonDerivedType(GetType(DatasourceDatabricks), "databricks")>
<JsonDerivedType(GetType(DatasourceFabric), "fabric")>
<JsonDerivedType(GetType(DatasourceDuckDb), "duckdb")>
<JsonDerivedType(GetType(DatasourceSqlServer), "sqlserver")>
Public MustInherit Class DataSourceBase
    Implements IDataSource, ISource

    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Built from the other properties on each read, so it is never written to JSON.
    ''' </summary>
    <JsonIgnore>
    <NoSerialize>
    Public Overridable ReadOnly Property ConnectionString As String Implements IDataSource.ConnectionString
        Get
            Return GetConnectionString
        End Get
    End Property

    ''' <summary>
    ''' The connection string under its other name: a source overrides one of the two (DatasourceGeneric, whose
    ''' ConnectionString is a stored setting, overrides this one).
    ''' </summary>
    <JsonIgnore>
    <NoSerialize>
    Public Overridable ReadOnly Property GetConnectionString As String
        Get
            Return ConnectionString
        End Get
    End Property

    ' SQL Server unless the source sets its own (the SQL Server sources set none: the non-nullable property gave SQLServer).
    Public Overridable Property Dialect As SqlDialect? = SqlDialect.SQLServer Implements IDataSource.Dialect

    ''' <summary>
    ''' Picks the DataProvider subclass in DataProvider.Create, so it is excluded from JSON.
    ''' </summary>
    Public MustOverride ReadOnly Property DataProviderType As DataProviderType

    Overridable Property Name As String Implements IDataSource.Name, ISource.Name


End Class
