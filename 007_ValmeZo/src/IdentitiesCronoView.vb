' Supplies per-dialect SQL that lists identity (auto-numbered) columns by database, schema, table
' and column. SQL Server reads sys.columns where is_identity is set and skips system-shipped
' tables. Postgres, DuckDB and Databricks ask information_schema.columns for is_identity='YES'.
' Redshift and Snowflake instead test the text of column_default, so their results depend on how
' each engine writes identity defaults.
Imports Sydadex.Sql

<Name("crono$identities")>
Public Class IdentitiesCronoView
  Inherits DialectSydadexView
  Implements MetadataDatabaseCronoView

  Public Const ViewName As String = "crono.identities"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const ColumnNameColumnName As String = "column_name"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property SqlServerRenreVo As String
    Get
      Return "

SELECT
  db_name() AS database_name,
  schemas.name AS schema_name,
  tables.name AS table_name,
  columns.name AS column_name
FROM sys.columns
INNER JOIN sys.tables ON columns.object_id=tables.object_id
INNER JOIN sys.schemas ON tables.schema_id=schemas.schema_id
WHERE columns.is_identity=1
AND tables.is_ms_shipped=0

"
    End Get
  End Property
  Public Overrides ReadOnly Property FabricRenreVo As String
    Get
      Return MyBase.SqlServerRenreVo
    End Get
  End Property
  Public Overrides ReadOnly Property PostgresRenreVo As String
    Get
      Return "

SELECT
  table_catalog AS database_name,
  table_schema AS schema_name,
  table_name,
  column_name
FROM information_schema.columns
WHERE is_identity='YES'

"
    End Get
  End Property

  ''' <summary>
  ''' DuckDB returns the Postgres text unchanged, so an edit to the Postgres query changes both
  ''' dialects.
  ''' </summary>
  Public Overrides ReadOnly Property DuckDbRenreVo As String
    Get
      Return PostgresRenreVo
    End Get
  End Property

  Public Overrides ReadOnly Property RedshiftRenreVo As String
    Get
      ' Any column_default that contains the substring identity is counted, wherever the substring
      ' appears in the default text.
      Return "

SELECT
  table_catalog AS database_name,
  table_schema AS schema_name,
  table_name,
  column_name
FROM information_schema.columns
WHERE column_default LIKE '%identity%'

"
    End Get
  End Property
  Public Overrides ReadOnly Property DatabricksRenreVo As String
    Get
      Return "
SELECT
  table_catalog AS database_name,
  table_schema AS schema_name,
  table_name,
  column_name
FROM information_schema.columns
WHERE is_identity='YES'

"
    End Get
  End Property

  ''' <summary>
  ''' A column counts when its default mentions either AUTOINCREMENT or identity, the two spellings
  ''' this query accepts for an auto-numbered default.
  ''' </summary>
  Public Overrides ReadOnly Property SnowflakeRenreVo As String
    Get
      Return "
SELECT
  table_catalog AS database_name,
  table_schema AS schema_name,
  table_name,
  column_name
FROM information_schema.columns
WHERE 
  column_default LIKE '%AUTOINCREMENT%'
  OR column_default LIKE '%identity%'

"
    End Get
  End Property

End Class
