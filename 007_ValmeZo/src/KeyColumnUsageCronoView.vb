' Maps information_schema KEY_COLUMN_USAGE onto crono.key_column_usage, giving one row per column
' of each key constraint with its ordinal position. DefaultColumns pairs each view column name
' with the source column it reads, and the per-dialect Fix methods then adjust that mapping.
Imports Sydadex.Sql

<Name("crono$key_column_usage")>
Public Class KeyColumnUsageCronoView
  Inherits InformationSchemaCronoView

  Public Const ViewName As String = "crono.key_column_usage"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const ConstraintNameColumnName As String = "constraint_name"
  Public Const PositionColumnName As String = "position"
  Public Const ColumnNameColumnName As String = "column_name"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property TableName As String
    Get
      Return "KEY_COLUMN_USAGE"
    End Get
  End Property
  Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
    Get
      Dim dic = New Dictionary(Of String, String) From {
      {"constraint_constraint_name", "constraint_catalog"},
      {"constraint_schema_name", "consttraint_schema"},
      {DatabaseNameColumnName, "table_catalog"},
      {SchemaNameColumnName, "table_schema"},
      {TableNameColumnName, TableNameColumnName},
      {ConstraintNameColumnName, ConstraintNameColumnName},
      {PositionColumnName, "ordinal_position"},
      {ColumnNameColumnName, ColumnNameColumnName}
   }

      ' The two constraint-side entries are removed right after the initializer, so the returned
      ' mapping holds six entries.
      dic.Remove("constraint_constraint_name")
      dic.Remove("constraint_schema_name")

      Return dic
    End Get
  End Property

  Public Overrides Sub FixBigQueryColumns(dic As Dictionary(Of String, String))
  End Sub
  ''' <summary>
  ''' Snowflake's mapping is emptied completely, while the BigQuery override leaves the mapping
  ''' exactly as DefaultColumns built it.
  ''' </summary>
  Public Overrides Sub FixSnowflakeColumns(dic As Dictionary(Of String, String))
    dic.Clear()
  End Sub

End Class
