' Maps information_schema TABLE_CONSTRAINTS onto crono.table_constraints, giving one row per
' constraint with its table and type. Four boolean flags are derived from that type.
' ForeignKeysCronoView filters this view on is_foreign_key and joins it a second time to find
' referenced constraints.
Imports Sydadex.Sql

<Name("crono$table_constraints")>
Public Class TableConstraintsCronoView
  Inherits InformationSchemaCronoView

  Public Const ViewName As String = "crono.table_constraints"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const ConstraintNameColumnName As String = "constraint_name"
  Public Const ConstraintTypeColumnName As String = "constraint_type"
  Public Const IsPrimaryKeyColumnName As String = "is_primary_key"
  Public Const IsForeignKeyColumnName As String = "is_foreign_key"
  Public Const IsUniqueColumnName As String = "is_unique"
  Public Const IsCheckColumnName As String = "is_check"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property TableName As String
    Get
      Return "TABLE_CONSTRAINTS"
    End Get
  End Property

  Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
    Get
      ' Each flag tests constraint_type once. A row typed 'FOREIGN KEY' therefore satisfies only
      ' is_foreign_key, and a type outside the four listed satisfies none of the flags.
      Dim dic = New Dictionary(Of String, String) From {
      {DatabaseNameColumnName, "TABLE_CATALOG"},
      {SchemaNameColumnName, "table_schema"},
      {TableNameColumnName, TableNameColumnName},
      {"constraint_database_name", "constraint_catalog"},
      {"constraint_schema_name", "constraint_schema"},
      {ConstraintNameColumnName, Nothing},
      {ConstraintTypeColumnName, Nothing},
      {IsPrimaryKeyColumnName, "if(constraint_type='PRIMARY KEY')"},
      {IsForeignKeyColumnName, "if(constraint_type='FOREIGN KEY')"},
      {IsUniqueColumnName, "if(constraint_type='UNIQUE')"},
      {IsCheckColumnName, "if(constraint_type='CHECK')"}
      }

      ' Both constraint-side entries are removed after the initializer, so the returned mapping
      ' holds nine entries.
      dic.Remove("constraint_database_name")
      dic.Remove("constraint_schema_name")

      Return dic
    End Get
  End Property
End Class
