' Builds one row for each column of each foreign key, paired with the column it references. It
' reads other crono views rather than a dialect catalog, so the one query serves every dialect.
' key_column_usage is read twice: once for the referencing key, and once, through the unique_*
' columns of referential_constraints, for the referenced key. ansi_columns adds the nullability of
' the referencing column.
Imports Sydadex.Sql

<Name("crono$foreign_key_columns")>
Public Class ForeignKeyColumnsCronoView
  Inherits GenericCronoView
  Implements MetadataDatabaseCronoView
  Implements StableCronoView

  Public Const ViewName As String = "crono.foreign_key_columns"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const ConstraintNameColumnName As String = "constraint_name"
  Public Const PositionColumnName As String = "position"
  Public Const ColumnNameColumnName As String = "column_name"
  Public Const IsNullableColumnName As String = "is_nullable"
  Public Const ReferencedDatabaseNameColumnName As String = "referenced_database_name"
  Public Const ReferencedSchemaNameColumnName As String = "referenced_schema_name"
  Public Const ReferencedTableNameColumnName As String = "referenced_table_name"
  Public Const ReferencedColumnNameColumnName As String = "referenced_column_name"


  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()


  Public Overrides Function RenreVo() As String
    ' Matching keys.position to pk.position lines up composite keys column by column. For example,
    ' a key on (a, b) that references (x, y) yields a→x at position 1 and b→y at position 2. Every
    ' join is inner, so a key column with no ansi_columns row is dropped.
    Return "


select
	keys.database_name,
	keys.schema_name,
	keys.table_name,
	keys.constraint_name,
	keys.position,
	keys.column_name,
	ansi_columns.is_nullable,
	pk.database_name	referenced_database_name,
	pk.schema_name		referenced_schema_name,
	pk.table_name		referenced_table_name,
	pk.column_name referenced_column_name
from crono.key_column_usage keys
inner join crono.referential_constraints ref using (database_name, schema_name, constraint_name)
inner join crono.key_column_usage pk on (ref.unique_database_name=pk.database_name and ref.unique_schema_name=pk.schema_name and ref.unique_constraint_name=pk.constraint_name and keys.position=pk.position)
inner join crono.ansi_columns using (database_name,schema_name,table_name,column_name)

"
  End Function

End Class
