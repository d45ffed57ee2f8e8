' Supplies per-dialect SQL text for a metadata view that lists each column default with its
' database, schema, table, column, constraint name and defining expression. The SQL Server query
' starts from the default constraints and joins outward to the owning column, then its table, then
' its schema. Fabric returns that same text. The Postgres query reads pg_attrdef and ties each
' stored default to its table, schema and attribute through the attribute number.
Imports Sydadex.Sql

<Name("crono$default_constraints")>
Public Class DefaultConstraintsCronoView
  Inherits DialectSydadexView
  Implements MetadataDatabaseCronoView

  Public Const ViewName As String = "crono.default_constraints"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const ColumnNameColumnName As String = "column_name"
  Public Const DefaultConstraintNameColumnName As String = "default_constraint_name"
  Public Const DefaultConstraintDefinitionColumnName As String = "default_constraint_definition"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property SqlServerRenreVo As String
    Get
      Return "

SELECT
  db_name() database_name,
  schemas.name AS schema_name,
  tables.name AS table_name,
  columns.name AS column_name,
  default_constraints.name AS default_constraint_name,
  default_constraints.definition AS default_constraint_definition
FROM sys.default_constraints
INNER JOIN sys.columns using (parent_object_id object_id,parent_column_id column_id)
INNER JOIN sys.tables using  [columns](object_id)
INNER JOIN sys.schemas using [tables](schema_id schema_id)

"
    End Get
  End Property
  Public Overrides ReadOnly Property FabricRenreVo As String
    Get
      Return SqlServerRenreVo
    End Get
  End Property
  ''' <summary>
  ''' Postgres defaults carry no names of their own, so every row gets the fixed text 'DF' as
  ''' default_constraint_name. pg_get_expr turns the stored adbin tree back into readable SQL text,
  ''' and the WHERE clause drops the two system schemas.
  ''' </summary>
  Public Overrides ReadOnly Property PostgresRenreVo As String
    Get
      Return "

  SELECT
    current_database() AS database_name,
    n.nspname AS schema_name,
    c.relname AS table_name,
    a.attname AS column_name,
    'DF' AS default_constraint_name,
    pg_get_expr(d.adbin, d.adrelid) AS default_constraint_definition
  FROM pg_attrdef d
  INNER JOIN pg_class c ON d.adrelid=c.oid
  INNER JOIN pg_namespace n ON c.relnamespace=n.oid
  INNER JOIN pg_attribute a ON a.attrelid=c.oid AND a.attnum=d.adnum
  WHERE 
    n.nspname NOT IN ('pg_catalog','information_schema')

"
    End Get
  End Property

End Class
