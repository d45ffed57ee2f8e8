' Maps information_schema ROUTINES onto crono.routines, giving one row per routine. Each row holds
' the routine's type, return data type, definition, body, language, and creation and alteration
' times. DefaultColumns lists ten columns. Redshift drops the two date columns and keeps eight,
' while DuckDB and Snowflake get an emptied mapping.
Imports Sydadex.Sql

<Name("crono$routines")>
Public Class RoutinesCronoView
  Inherits InformationSchemaCronoView
  Implements StableCronoView

  Public Const ViewName As String = "crono.routines"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const RoutineNameColumnName As String = "routine_name"
  Public Const RoutineTypeColumnName As String = "routine_type"
  Public Const DataTypeColumnName As String = "data_type"
  Public Const RoutineDefinitionColumnName As String = "routine_definition"
  Public Const RoutineBodyColumnName As String = "routine_body"
  Public Const ExternalLanguageColumnName As String = "external_language"
  Public Const CreatedDateColumnName As String = "created_date"
  Public Const LastAlteredDateColumnName As String = "last_altered_date"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property TableName As String
    Get
      Return "ROUTINES"
    End Get
  End Property

  Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
    Get
      ' The source columns created and last_altered feed the view columns created_date and
      ' last_altered_date.
      Return New Dictionary(Of String, String) From {
        {DatabaseNameColumnName, "ROUTINE_CATALOG"},
        {SchemaNameColumnName, "ROUTINE_SCHEMA"},
        {RoutineNameColumnName, Nothing},
        {RoutineTypeColumnName, Nothing},
        {DataTypeColumnName, Nothing},
        {RoutineDefinitionColumnName, Nothing},
        {RoutineBodyColumnName, Nothing},
        {ExternalLanguageColumnName, Nothing},
        {CreatedDateColumnName, "created"},
        {LastAlteredDateColumnName, "last_altered"}
        }
    End Get
  End Property

  ''' <summary>
  ''' Only the two date columns are removed; every other Redshift entry stays as DefaultColumns
  ''' built it.
  ''' </summary>
  Public Overrides Sub FixRedshiftColumns(dic As Dictionary(Of String, String))
    dic.Remove(CreatedDateColumnName)
    dic.Remove(LastAlteredDateColumnName)
  End Sub
  ''' <summary>
  ''' DuckDB, like Snowflake below, receives an empty mapping.
  ''' </summary>
  Public Overrides Sub FixDuckDBColumns(dic As Dictionary(Of String, String))
    dic.Clear()
  End Sub
  Public Overrides Sub FixSnowflakeColumns(dic As Dictionary(Of String, String))
    dic.Clear()
  End Sub
End Class
