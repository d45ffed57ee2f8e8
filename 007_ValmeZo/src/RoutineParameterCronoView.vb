' Maps information_schema PARAMETERS onto crono.routine_parameters, giving one row per routine
' parameter with its position, mode, name, type and size details. Routines are identified by their
' SPECIFIC_ catalog, schema and name. Redshift, DuckDB and Snowflake get an emptied mapping.
' BigQuery keeps everything except the three size columns.
Imports Sydadex.Sql

<Name("crono$routine_parameters")>
Public Class RoutineParameterCronoView
  Inherits InformationSchemaCronoView
  Implements StableCronoView

  Public Const ViewName As String = "crono.routine_parameters"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const RoutineNameColumnName As String = "routine_name"
  Public Const PositionColumnName As String = "position"
  Public Const ParameterModeColumnName As String = "parameter_mode"
  Public Const ParameterNameColumnName As String = "parameter_name"
  Public Const DataTypeColumnName As String = "data_type"
  Public Const MaximumLengthColumnName As String = "maximum_length"
  Public Const NumericPrecisionColumnName As String = "numeric_precision"
  Public Const NumericScaleColumnName As String = "numeric_scale"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property TableName As String
    Get
      Return "PARAMETERS"
    End Get
  End Property

  Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
    Get
      ' CHARACTER_MAXIMUM_LENGTH feeds maximum_length. The entries given Nothing pass no source
      ' name.
      Return New Dictionary(Of String, String) From {
        {DatabaseNameColumnName, "SPECIFIC_CATALOG"},
        {SchemaNameColumnName, "SPECIFIC_SCHEMA"},
        {RoutineNameColumnName, "SPECIFIC_NAME"},
        {PositionColumnName, "ORDINAL_POSITION"},
        {ParameterModeColumnName, Nothing},
        {ParameterNameColumnName, Nothing},
        {DataTypeColumnName, Nothing},
        {MaximumLengthColumnName, "CHARACTER_MAXIMUM_LENGTH"},
        {NumericPrecisionColumnName, Nothing},
        {NumericScaleColumnName, Nothing}
        }
    End Get
  End Property

  ''' <summary>
  ''' This override and the DuckDB and Snowflake overrides below it each clear the whole mapping.
  ''' </summary>
  Public Overrides Sub FixRedshiftColumns(dic As Dictionary(Of String, String))
    dic.Clear()
  End Sub
  Public Overrides Sub FixDuckDBColumns(dic As Dictionary(Of String, String))
    dic.Clear()
  End Sub
  Public Overrides Sub FixSnowflakeColumns(dic As Dictionary(Of String, String))
    dic.Clear()
  End Sub

  ''' <summary>
  ''' Removes the length, precision and scale entries, which leaves seven of the ten columns for
  ''' BigQuery.
  ''' </summary>
  Public Overrides Sub FixBigQueryColumns(dic As Dictionary(Of String, String))
    dic.Remove(MaximumLengthColumnName)
    dic.Remove(NumericPrecisionColumnName)
    dic.Remove(NumericScaleColumnName)
  End Sub
End Class
