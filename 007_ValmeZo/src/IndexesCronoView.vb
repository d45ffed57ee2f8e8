' Supplies per-dialect SQL giving one row per index with its table and its uniqueness,
' primary-key, disabled and clustered flags, without listing columns. SQL Server filters heaps out
' of sys.indexes before joining tables and schemas, and it skips system-shipped tables. Fabric
' reuses that text. Postgres, which Redshift also uses, joins pg_indexes to pg_class by index name
' and then to pg_index for the flags.
Imports Sydadex.Sql

<Name("crono$indexes")>
Public Class IndexesCronoView
  Inherits DialectSydadexView
  Implements MetadataDatabaseCronoView
  Implements StableCronoView

  Public Const ViewName As String = "crono.indexes"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const IndexNameColumnName As String = "index_name"
  Public Const IsUniqueColumnName As String = "is_unique"
  Public Const IsPrimaryKeyColumnName As String = "is_primary_key"
  Public Const IsDisabledColumnName As String = "is_disabled"
  Public Const IsClusteredColumnName As String = "is_clustered"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property FabricRenreVo As String
    Get
      Return SqlServerRenreVo
    End Get
  End Property
  Public Overrides ReadOnly Property RedshiftRenreVo As String
    Get
      Return PostgresRenreVo
    End Get
  End Property

  Public Overrides ReadOnly Property SqlServerRenreVo As String
    Get
      ' The filter clause drops heap entries before the joins. boolean() turns the bit flags into
      ' booleans, and the CASE gives TRUE only when type_desc is 'CLUSTERED', so every other index
      ' type reports FALSE.
      Return "

SELECT
  db_name() AS database_name,
  schemas.name AS schema_name,
  tables.name AS table_name,
  indexes.name AS index_name,
  boolean(indexes.is_unique) AS is_unique,
  boolean(indexes.is_primary_key) AS is_primary_key,
  boolean(indexes.is_disabled) AS is_disabled,
  CASE indexes.type_desc 
    WHEN 'CLUSTERED' THEN TRUE 
    ELSE FALSE 
  END AS is_clustered
FROM sys.indexes filter (indexes.type_desc<>'HEAP') 
INNER JOIN sys.tables using object_id
INNER JOIN sys.schemas using [tables](schema_id)
WHERE tables.is_ms_shipped=0

"
    End Get
  End Property
  Public Overrides ReadOnly Property PostgresRenreVo As String
    Get
      ' is_disabled is fixed at FALSE. The query has no WHERE clause, so it returns indexes from
      ' every schema that pg_indexes reports.
      Return "

SELECT
  current_database() AS database_name,
  schemaname AS schema_name,
  tablename AS table_name,
  indexname AS index_name,
  CAST(ix.indisunique AS boolean) AS is_unique,
  CAST(ix.indisprimary AS boolean) AS is_primary_key,
  CAST(FALSE AS boolean) AS is_disabled,
  CAST(ix.indisclustered AS boolean) AS is_clustered
FROM pg_indexes pi
INNER JOIN pg_class c ON pi.indexname=c.relname
INNER JOIN pg_index ix ON c.oid=ix.indexrelid

"
    End Get
  End Property
End Class
