' Supplies per-dialect SQL giving one row per column of each index, with the index's name and
' flags repeated on every row, so an index on (a, b) yields two rows. SQL Server walks sys.indexes
' through tables, schemas, index_columns and columns, skipping heaps and system-shipped tables.
' Fabric reuses that text. The Postgres query, which Redshift also uses, starts from pg_indexes
' and resolves both the table and the index to pg_class by name.
Imports Sydadex.Sql

<Name("crono$index_columns")>
Public Class IndexColumnsCronoView
  Inherits DialectSydadexView
  Implements MetadataDatabaseCronoView
  Implements StableCronoView

  Public Const ViewName As String = "crono.index_columns"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const IndexNameColumnName As String = "index_name"
  Public Const IsUniqueColumnName As String = "is_unique"
  Public Const IsPrimaryKeyColumnName As String = "is_primary_key"
  Public Const IsDisabledColumnName As String = "is_disabled"
  Public Const IsClusteredColumnName As String = "is_clustered"
  Public Const ColumnNameColumnName As String = "column_name"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  ''' <summary>
  ''' Fabric gets the SQL Server text exactly as that getter returns it, including the whitespace
  ''' trimming.
  ''' </summary>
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
      ' The flags are cast to bit so each row carries boolean values. is_clustered is derived from
      ' type_desc: 1 for 'CLUSTERED' and 0 for anything else. TrimAllWhitespace is applied to this
      ' text before it is returned.
      Return "

SELECT
  db_name() AS database_name,
  schemas.name AS schema_name,
  tables.name AS table_name,
  indexes.name AS index_name,
  CAST(indexes.is_unique AS bit) AS is_unique,
  CAST(indexes.is_primary_key AS bit) AS is_primary_key,
  CAST(indexes.is_disabled AS bit) AS is_disabled,
  CAST(CASE WHEN indexes.type_desc='CLUSTERED' THEN 1 ELSE 0 END AS bit) AS is_clustered,
  columns.name AS column_name
FROM sys.indexes
INNER JOIN sys.tables ON indexes.object_id=tables.object_id
INNER JOIN sys.schemas ON tables.schema_id=schemas.schema_id
INNER JOIN sys.index_columns ON indexes.object_id=index_columns.object_id
  AND indexes.index_id=index_columns.index_id
INNER JOIN sys.columns ON index_columns.object_id=columns.object_id
  AND index_columns.column_id=columns.column_id
WHERE tables.is_ms_shipped=0
AND indexes.type_desc<>'HEAP'

".TrimAllWhitespace
    End Get
  End Property
  Public Overrides ReadOnly Property PostgresRenreVo As String
    Get
      ' is_disabled is always FALSE here, because the query reads no disabled state. attnum>0
      ' skips system columns, and pg_depend links the index to each table column it depends on
      ' through refobjsubid.
      Return "

SELECT
  current_database() AS database_name,
  pi.schemaname AS schema_name,
  pi.tablename AS table_name,
  pi.indexname AS index_name,
  CAST(ix.indisunique AS boolean) AS is_unique,
  CAST(ix.indisprimary AS boolean) AS is_primary_key,
  CAST(FALSE AS boolean) AS is_disabled,
  CAST(ix.indisclustered AS boolean) AS is_clustered,
  a.attname AS column_name
FROM pg_indexes pi
INNER JOIN pg_class ct ON ct.relname=pi.tablename
INNER JOIN pg_class ci ON ci.relname=pi.indexname
INNER JOIN pg_index ix ON ix.indexrelid=ci.oid AND ix.indrelid=ct.oid
INNER JOIN pg_attribute a ON a.attrelid=ct.oid AND a.attnum>0
INNER JOIN pg_depend d ON d.objid=ci.oid AND d.refobjsubid=a.attnum
WHERE pi.schemaname NOT IN ('pg_catalog','information_schema')
"
    End Get
  End Property
End Class
