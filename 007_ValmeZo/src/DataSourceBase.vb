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
    Implements IDataSource

    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Built from the other properties on each read, so it is never written to JSON.
    ''' </summary>
    <JsonIgnore>
    <NoSerialize>
    Public MustOverride ReadOnly Property ConnectionString As String Implements IDataSource.ConnectionString

    Public Overridable Property Dialect As SqlDialect? Implements IDataSource.Dialect

    ''' <summary>
    ''' Picks the DataProvider subclass in DataProvider.Create, so it is excluded from JSON.
    ''' </summary>
    Public MustOverride ReadOnly Property DataProviderType As DataProviderType

    Overridable Property Name As String Implements IDataSource.Name


End Class
