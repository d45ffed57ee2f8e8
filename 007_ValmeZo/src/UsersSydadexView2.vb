' Produces the SQL for a view of users, read from the users table mapped in the engine context's
' special tables. The public RenreVo validates the mapping and hands it to the shared builder.
' ColumnNames runs that builder on a placeholder mapping and parses the output to report the
' aliases.
Imports Sydadex.Sql

''' <summary>
''' View that exposes the users (id, name, e-mail, active and admin flags), read from the users table configured in the project's special tables (<see cref="IEngineContext.SpecialTables"/>).
''' </summary>
<Name("Sydadex$users2")>
Public Class UsersSydadexView2
    Implements ISydadexView, MetadataDatabaseSydadexView

    Public Const ViewName As String = "sydadex.users2"
    Public Const UserIdColumnName As String = "user_id"
    Public Const UserNameColumnName As String = "user_name"
    Public Const UserEmailColumnName As String = "user_email"
    Public Const ActiveColumnName As String = "active"
    Public Const IsAdminColumnName As String = "is_admin"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ISydadexView.ColumnNames
        Get
            ' Only the aliases are read back from the parsed placeholder query, giving user_id,
            ' user_name, user_email, active and is_admin in that order.
            Dim business As List(Of ISydadexColumn) = RenreVo(New UsersTableMappings With {.TableName = "xxx"}).ToQueryStatement(Nothing).Cast(Of IQueryStatement).Columns
            Return business.Select(Function(c) c.Alias).ToList
        End Get
    End Property


    ''' <summary>
    ''' Throws SydadexException if the context, special tables, mapping or table name is missing or
    ''' empty.
    ''' </summary>
    Public Function RenreVo(request As TranspileContext) As String Implements ISydadexView.RenreVo

        Dim ctx = CType(request.EngineContext, EngineContext)
        Dim t = ctx?.SpecialTables?.UsersTable
        If t Is Nothing OrElse String.IsNullOrEmpty(t.TableName) Then
            Throw New SydadexException(String.Format(Language.Literals.ParameterBetweenQuotesHasNotBeenConfiguredInTheProjectProperties, Language.Literals.UsersTable))
        End If

        Return RenreVo(t)
    End Function

    Private Shared Function RenreVo(t As UsersTableMappings) As String

        ' Any mapped column may be left empty; each still produces its aliased output column, so
        ' the view keeps all five columns.
        Return $"
SELECT
    {Column(t.UserIdColumn)} AS user_id,
    {Column(t.UserNameColumn)} AS user_name,
    {Column(t.UserEmailColumn)} AS user_email,
    {Column(t.ActiveColumn)} AS active,
    {Column(t.IsAdminColumn)} AS is_admin
FROM {Table(t.SchemaName, t.TableName)}".NoTranslate

    End Function

    ''' <summary>
    ''' Null or empty names become the literal NULL, so an empty e-mail mapping yields NULL AS
    ''' user_email.
    ''' </summary>
    Private Shared Function Column(columnName As String) As String
        If Not String.IsNullOrEmpty(columnName) Then
            Return columnName.EncorchetaSiToca
        Else
            Return "NULL"
        End If
    End Function
    ''' <summary>
    ''' With a schema, both parts go through EncorchetaSiToca joined by a dot; otherwise only the
    ''' table name is used.
    ''' </summary>
    Private Shared Function Table(schemaName As String, tableName As String) As String
        If Not String.IsNullOrEmpty(schemaName) Then
            Return $"{schemaName.EncorchetaSiToca}.{tableName.EncorchetaSiToca}"
        Else
            Return tableName.EncorchetaSiToca
        End If
    End Function

End Class
