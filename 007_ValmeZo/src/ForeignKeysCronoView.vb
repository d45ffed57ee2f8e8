' Produces one row per foreign key, with the table that owns it and the unique or primary
' constraint it references, by joining crono views. referential_constraints drives the query.
' table_constraints is joined twice: first filtered to foreign keys to get the owning table, then
' on the unique_* columns to get the referenced constraint, its type and its table. match_option,
' update_rule and delete_rule are left unqualified and pass through from referential_constraints,
' the only joined view whose mapping has them.
Imports Sydadex.Sql

<Name("crono$foreign_keys")>
Public Class ForeignKeysCronoView
  Inherits GenericCronoView
  Implements MetadataDatabaseCronoView
  Implements StableCronoView

  Public Const ViewName As String = "crono.foreign_keys"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const ConstraintNameColumnName As String = "constraint_name"
  Public Const UniqueConstraintNameColumnName As String = "unique_constraint_name"
  Public Const UniqueConstraintTypeColumnName As String = "unique_constraint_type"
  Public Const ReferencedDatabaseNameColumnName As String = "referenced_database_name"
  Public Const ReferencedSchemaNameColumnName As String = "referenced_schema_name"
  Public Const ReferencedTableNameColumnName As String = "referenced_table_name"
  Public Const MatchOptionColumnName As String = "match_option"
  Public Const UpdateRuleColumnName As String = "update_rule"
  Public Const DeleteRuleColumnName As String = "delete_rule"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides Function RenreVo() As String
    ' Every table-level column is qualified through fk or unique_constraint, because both
    ' table_constraints joins expose the same column names.
    Return "

select 
    fk.database_name database_name,
    fk.schema_name schema_name,
    fk.table_name table_name,
    fk.constraint_name constraint_name,
    unique_constraint.constraint_name unique_constraint_name,
    unique_constraint.constraint_type unique_constraint_type,
    unique_constraint.database_name referenced_database_name,
    unique_constraint.schema_name referenced_schema_name,
    unique_constraint.table_name referenced_table_name,
    match_option,
    update_rule,
    delete_rule
FROM crono$referential_constraints master
inner join crono$table_constraints filter (is_foreign_key=TRUE) fk using (database_name, schema_name, constraint_name)
inner join crono$table_constraints unique_constraint using (unique_database_name database_name, unique_schema_name  schema_name, unique_constraint_name constraint_name)


"
  End Function
End Class
