' Maps information_schema TABLES onto crono.tables, giving one row per table or view. Each row
' holds its type, its is_table and is_view flags, and its creation and alteration dates. The dates
' default to a typed NULL, and each dialect override replaces them with whatever source that
' dialect offers.
Imports Sydadex.Sql

<Name("crono$tables")>
Public Class TablesCronoView
  Inherits InformationSchemaCronoView
  Implements StableCronoView

  ''' <summary>
  ''' A typed NULL keeps the date columns typed as DATETIME for a dialect that supplies no dates.
  ''' </summary>
  Private Const NullDate As String = "CAST(NULL AS DATETIME)"
  Public Const ViewName As String = "crono.tables"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const TableNameColumnName As String = "table_name"
  Public Const TableTypeColumnName As String = "table_type"
  Public Const IsTableColumnName As String = "is_table"
  Public Const IsViewColumnName As String = "is_view"
  Public Const CreatedDateColumnName As String = "created_date"
  Public Const LastAlteredDateColumnName As String = "last_altered_date"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property TableName As String
    Get
      Return "TABLES"
    End Get
  End Property

  Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
    Get
      ' is_table accepts BASE TABLE, MANAGED and EXTERNAL, and is_view accepts VIEW and
      ' MATERIALIZED VIEW. A type that appears in neither list satisfies neither flag.
      Return New Dictionary(Of String, String) From {
    {DatabaseNameColumnName, "table_catalog"},
    {SchemaNameColumnName, "table_schema"},
    {TableNameColumnName, Nothing},
    {TableTypeColumnName, Nothing},
    {IsTableColumnName, "if(table_type in ('BASE TABLE', 'MANAGED', 'EXTERNAL'))"},
    {IsViewColumnName, "if(table_type in ('VIEW', 'MATERIALIZED VIEW'))"},
    {CreatedDateColumnName, NullDate},
    {LastAlteredDateColumnName, NullDate}
    }
    End Get
  End Property

  Public Overrides Sub FixSqlServerColumns(dic As Dictionary(Of String, String))
    ' Each date is a correlated lookup in sys.objects. quotename brackets both name parts, so a
    ' schema sales and a table order resolve through object_id('[sales].[order]').
    Dim objectcondition = "o.object_id = object_id(concat(quotename(table_schema), '.', quotename(table_name)))"
    dic(CreatedDateColumnName) = $"(SELECT o.create_date FROM sys.objects o WHERE {objectcondition})"
    dic(LastAlteredDateColumnName) = $"(SELECT o.modify_date FROM sys.objects o WHERE {objectcondition})"
  End Sub

  Public Overrides Sub FixSnowflakeColumns(dic As Dictionary(Of String, String))
    dic(CreatedDateColumnName) = "created"
    dic(LastAlteredDateColumnName) = "last_altered"
  End Sub

  Public Overrides Sub FixDatabricksColumns(dic As Dictionary(Of String, String))
    dic(CreatedDateColumnName) = "created"
    dic(LastAlteredDateColumnName) = "last_altered"
  End Sub

  ''' <summary>
  ''' BigQuery gets only a creation time, so last_altered_date keeps NullDate.
  ''' </summary>
  Public Overrides Sub FixBigQueryColumns(dic As Dictionary(Of String, String))
    dic(CreatedDateColumnName) = "creation_time"
  End Sub
End Class
