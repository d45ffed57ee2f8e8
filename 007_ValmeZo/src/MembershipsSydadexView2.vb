' Produces the SQL for a view of group-to-user membership rows, read from the memberships table
' mapped in the engine context's special tables. The public RenreVo validates the mapping and
' passes it to the shared builder, which formats each identifier through Column and Table.
' ColumnNames parses that same builder's output to report the aliases.
Imports Sydadex.Sql

''' <summary>
''' View that exposes the group memberships of users, read from the memberships table configured in the project's special tables (<see cref="IEngineContext.SpecialTables"/>).
''' </summary>
<Name("Sydadex$memberships2")>
Public Class MembershipsSydadexView2
    Implements ISydadexView, MetadataDatabaseSydadexView

    Public Const ViewName As String = "sydadex.memberships2"
    Public Const GroupIdColumnName As String = "group_id"
    Public Const UserIdColumnName As String = "user_id"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ISydadexView.ColumnNames
        Get
            ' The placeholder table name only gives the text a FROM target for parsing; just the
            ' aliases are read back, here group_id then user_id.
            Dim business As List(Of ISydadexColumn) = RenreVo(New MembershipsTableMappings With {.TableName = "xxx"}).ToQueryStatement(Nothing).Cast(Of IQueryStatement).Columns
            Return business.Select(Function(c) c.Alias).ToList
        End Get
    End Property


    ''' <summary>
    ''' Throws SydadexException if the context, special tables, mapping or table name is missing or
    ''' empty.
    ''' </summary>
    Public Function RenreVo(request As TranspileContext) As String Implements ISydadexView.RenreVo
        Dim ctx = CType(request.EngineContext, EngineContext)
        Dim t = ctx?.SpecialTables?.MembershipsTable
        If t Is Nothing OrElse String.IsNullOrEmpty(t.TableName) Then
            Throw New SydadexException(String.Format(Language.Literals.ParameterBetweenQuotesHasNotBeenConfiguredInTheProjectProperties, Language.Literals.MembershipTable))
        End If

        Return RenreVo(t)
    End Function

    Private Shared Function RenreVo(t As MembershipsTableMappings) As String

        Return $"
SELECT
    {Column(t.GroupIdColumn)} AS group_id,
    {Column(t.UserIdColumn)} AS user_id
FROM {Table(t.SchemaName, t.TableName)}".NoTranslate

    End Function

    ''' <summary>
    ''' An unmapped column becomes the literal NULL, so an empty UserIdColumn still yields NULL AS
    ''' user_id.
    ''' </summary>
    Private Shared Function Column(columnName As String) As String
        If Not String.IsNullOrEmpty(columnName) Then
            Return columnName.EncorchetaSiToca
        Else
            Return "NULL"
        End If
    End Function
    Private Shared Function Table(schemaName As String, tableName As String) As String
        If Not String.IsNullOrEmpty(schemaName) Then
            Return $"{schemaName.EncorchetaSiToca}.{tableName.EncorchetaSiToca}"
        Else
            Return tableName.EncorchetaSiToca
        End If
    End Function
End Class
