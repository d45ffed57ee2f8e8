' Maps information_schema SCHEMATA onto crono.schemas, giving one row per schema with its
' database, owner and default character set. Redshift is handled differently:
' InformationSchemaTableName points it at pg_namespace, and FixRedshiftColumns rewrites every
' expression to use that catalog's columns. These two overrides must therefore change together.
Imports Sydadex.Sql

<Name("crono$schemas")>
Public Class SchemasCronoView
  Inherits InformationSchemaCronoView
  Implements StableCronoView

  Public Const ViewName As String = "crono.schemas"
  Public Const DatabaseNameColumnName As String = "database_name"
  Public Const SchemaNameColumnName As String = "schema_name"
  Public Const SchemaOwnerColumnName As String = "schema_owner"
  Public Const DefaultCharacterSetNameColumnName As String = "default_character_set_name"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

  Public Overrides ReadOnly Property TableName As String
    Get
      Return "SCHEMATA"
    End Get
  End Property

  Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
    Get
      Return New Dictionary(Of String, String) From {
      {DatabaseNameColumnName, "catalog_name"},
      {SchemaNameColumnName, Nothing},
      {SchemaOwnerColumnName, Nothing},
      {DefaultCharacterSetNameColumnName, Nothing}
      }
    End Get
  End Property

  Public Overrides Sub FixDatabricksColumns(dic As Dictionary(Of String, String))
    dic.Remove(DefaultCharacterSetNameColumnName)
  End Sub
  Public Overrides Sub FixBigQueryColumns(dic As Dictionary(Of String, String))
    dic.Remove(DefaultCharacterSetNameColumnName)
  End Sub
  Public Overrides Sub FixRedshiftColumns(dic As Dictionary(Of String, String))
    ' The database name comes from current_database(), since pg_namespace has no catalog column.
    ' pg_get_userbyid turns the owner id into a user name.
    dic(DatabaseNameColumnName) = "current_database()"
    dic(SchemaNameColumnName) = "nspname"
    dic(SchemaOwnerColumnName) = "pg_get_userbyid(nspowner)"
    dic.Remove(DefaultCharacterSetNameColumnName)
  End Sub

  ''' <summary>
  ''' Only Redshift is redirected; every other dialect gets the table name from the base class.
  ''' </summary>
  Public Overrides Function InformationSchemaTableName(sqldialect As SqlDialect) As String
    If sqldialect = SqlDialect.Redshift Then
      Return "pg_namespace"
    End If
    Return MyBase.InformationSchemaTableName(sqldialect)
  End Function

End Class
