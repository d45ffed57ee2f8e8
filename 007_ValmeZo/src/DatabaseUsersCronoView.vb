' Builds one query over all databases of the request's connection and joins their parts with UNION
' ALL. For each database it lists the users and the server login each one maps to. RenreVo orders
' the databases and writes a COMBINE WITH UNION ALL header. GetCombineItem then renders one named
' block per database.
Imports System.Text
Imports Sydadex.Sql

''' <summary>
''' Usuarios del motor de base de datos (interpretado para sql server de momento)
''' </summary>
<Name("Crono$DatabaseUsers")>
Public Class DatabaseUsersCronoView
	Implements ICronoView
	Implements MetadataDatabaseCronoView

	Public Const ViewName As String = "crono.databaseusers"
	Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier

	Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements Sql.ICronoView.ColumnNames
		Get
			Return Nothing
		End Get
	End Property

	Public Function RenreVo(request As TranspileContext) As String Implements Sql.ICronoView.RenreVo

		Dim eCtx = request.EngineContext
		Dim setup = request.Connection

		' Fails early when the request has no connection, before Databases is read.
		NotExpectedException.AssertNotNullReference(setup, NameOf(request.Connection))

		Dim databases = setup.Databases.Ordered

		Dim sb As New StringBuilder
		sb.AppendLine("COMBINE WITH UNION ALL".NoTranslate)
		sb.AppendLine(databases.Select(Function(db) GetCombineItem(db)).JoinCommaLines)

		Return sb.ToString
	End Function

	Public Function GetCombineItem(dbName As String) As String

		' filter (type='S') keeps principals of type S. The LEFT JOIN keeps users that have no
		' matching server login, and their login columns come back NULL.
		Dim item = "
	SELECT 
		'{0}' 						DatabaseName COLLATE DEFAULT,
		users.name						Username COLLATE DEFAULT,
		users.type_desc					TypeDescription COLLATE DEFAULT,
		users.default_schema_name		DefaultSchemaName COLLATE DEFAULT,
		users.create_date				CreationDate,
		users.modify_date				ModifiedDate,
		users.authentication_type_desc	AuthenticationType COLLATE DEFAULT,
		logins.name						[Login] COLLATE DEFAULT,
		logins.type_desc				LoginType COLLATE DEFAULT,
		logins.default_database_name	DefaultDatabaseName COLLATE DEFAULT,
		logins.default_language_name	DefaultLanguage COLLATE DEFAULT,
		logins.is_disabled				LoginDisabled
	FROM [{1}].sys.database_principals filter (type='S')  users
	LEFT JOIN sys.server_principals logins using sid"

		' One escape is used for the string literal and one for the bracketed name. For example,
		' a'b]c becomes 'a''b]c' and [a'b]]c]. A null name stays null.
		Dim literalName = dbName?.Replace("'", "''")
		Dim identifierName = dbName?.Replace("]", "]]")

		item = String.Format(item, literalName, identifierName).RemoveTab.TrimStartWhitespaces

		Dim sb As New StringBuilder

		' Each block reads "[name] AS (" and then the indented query. Blocks are joined by commas
		' under the header.
		sb.AppendLine(String.Format("[{0}] AS (", identifierName))
		sb.AppendLine(item.Tabulado)
		sb.Append(")")

		Return sb.ToString

	End Function


End Class
