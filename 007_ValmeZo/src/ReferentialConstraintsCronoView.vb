' Maps information_schema REFERENTIAL_CONSTRAINTS onto crono.referential_constraints, giving one
' row per foreign key constraint. Each row holds the catalog, schema and name of the unique
' constraint the key points to. The foreign key views use these unique_* columns as join keys to
' find the referenced constraint, so renaming them breaks those queries.
Imports Sydadex.Sql

<Name("crono$referential_constraints")>
Public Class ReferentialConstraintsCronoView
  Inherits InformationSchemaCronoView

  Public Const ViewName As String = "crono.referential_constraints"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const ConstraintNameColumnName As String = "constraint_name"
  Public Const UniqueDatabaseNameColumnName As String = "unique_database_name"
  Public Const UniqueSchemaNameColumnName As String = "unique_schema_name"
  Public Const UniqueConstraintNameColumnName As String = "unique_constraint_name"
  Public Const MatchOptionColumnName As String = "match_option"
  Public Const UpdateRuleColumnName As String = "update_rule"
  Public Const DeleteRuleColumnName As String = "delete_rule"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property TableName As String
    Get
      Return "REFERENTIAL_CONSTRAINTS"
    End Get
  End Property
  Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
    Get
      ' The constraint catalog and schema feed the database_name and schema_name columns. The
      ' three rule columns pass Nothing instead of a source name.
      Return New Dictionary(Of String, String) From {
        {DatabaseNameColumnName, "constraint_catalog"},
        {SchemaNameColumnName, "constraint_schema"},
        {ConstraintNameColumnName, ConstraintNameColumnName},
        {UniqueDatabaseNameColumnName, "unique_constraint_catalog"},
        {UniqueSchemaNameColumnName, "unique_constraint_schema"},
        {UniqueConstraintNameColumnName, UniqueConstraintNameColumnName},
        {MatchOptionColumnName, Nothing},
        {UpdateRuleColumnName, Nothing},
        {DeleteRuleColumnName, Nothing}
        }
    End Get
  End Property

  ''' <summary>
  ''' BigQuery's mapping is emptied completely.
  ''' </summary>
  Public Overrides Sub FixBigQueryColumns(dic As Dictionary(Of String, String))
    dic.Clear()
  End Sub
End Class
