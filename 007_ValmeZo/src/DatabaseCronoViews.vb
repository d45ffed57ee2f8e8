' Wraps database-backed sources as crono views that return a DataTable or SQL text. FreeSql and
' GetData run a query against a connection, GetSchema returns schema information instead of rows,
' Openrowset builds an OPENROWSET BULK statement from two file parameters, and Blocking supplies
' fixed SQL Server text about blocked requests. GetData and GetSchema resolve their source in the
' same order: the view's own Connection, else the context's, then ActualDatasource against the
' EngineContext. When nothing results, they throw NullReferenceException.
Imports System.Data.Common
Imports Sydadex.Sql

''' <summary>
''' Runs the Query text, converted by FreeSqlToRenreVo, on the connection of the context.
''' </summary>
<Name("Crono$FreeSql")>
Friend Class FreeSqlCronoView
    Inherits DataTableCronoView
    Implements DatabaseCronoView

    Public Const ViewName As String = "crono.freesql"

    ''' <summary>
    ''' Built once from ViewName when the type is initialised; the other views repeat this pair.
    ''' </summary>
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Sub New()
    End Sub

    <Index(0)>
    Public Property Query As String

    ''' <summary>
    ''' No fixed column layout is offered here; the columns are only known once the query has run.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        ' Uses context.Connection as it is, without the ActualDatasource resolution that GetData
        ' and GetSchema apply, and converts the free text with FreeSqlToRenreVo before executing
        ' it.
        Return context.Connection.ExecuteQuery(Me.Query.FreeSqlToRenreVo)
    End Function

End Class

<Name("Crono$GetData")>
Public Class GetDataCronoView
    Inherits DataTableCronoView
    Implements DatabaseCronoView

    Public Const ViewName As String = "crono.getdata"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Sub New()
    End Sub

    Public Property Connection As IDataSource
    Public Property Query As IQueryStatement

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        context.Logger()
        ' The view's own Connection takes precedence; the context's connection is only the
        ' fallback.
        Dim ds = If(Connection, context.Connection)
        ' The check below runs on the resolved value, so a resolution that yields Nothing is
        ' reported as a missing Connection, exactly like an absent one.
        ds = ds.ActualDatasource(CType(context.EngineContext, EngineContext))
        If ds Is Nothing Then
            Throw New NullReferenceException("Connection")
        End If
        ' Checked after the connection, so when both are missing the exception names Connection.
        If Me.Query Is Nothing Then
            Throw New NullReferenceException("Query")
        End If

        ' The query is sent as its RenreVo text to the resolved data source.
        Dim newSql = Me.Query.RenreVo
        Dim result = ds.ExecuteQuery(newSql)
        Return result

    End Function
End Class

<Name("Crono$GetSchema")>
Public Class GetSchemaCronoView
    Inherits DataTableCronoView
    Implements EtlCronoView

    Public Const ViewName As String = "crono.getschema"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Sub New()
    End Sub

    <Index(0)>
    Public Property Name As String
    Public Property Connection As IDataSource
    Public Property Query As IQueryStatement

    ''' <summary>
    ''' Picks what to describe in a fixed order. A Query wins over Name; with no Query, an empty
    ''' Name gives every table and a Name such as 'x' gives just that table.
    ''' </summary>
    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim log = context.Logger
        Dim ds = If(Connection, context.Connection)
        ' Same resolution as GetDataCronoView: own Connection, else the context's, then
        ' ActualDatasource, with Nothing reported as Connection.
        ds = ds.ActualDatasource(CType(context.EngineContext, EngineContext))
        If ds Is Nothing Then
            Throw New NullReferenceException("Connection")
        End If
        If Query IsNot Nothing Then
            ' Only the schema of the query's result is requested, with the engine context passed
            ' along.
            Return ds.ExecuteQuerySchemaOnly(Query, CType(context.EngineContext, EngineContext))
        Else
            If Name.IsNullOrEmpty Then
                ' A null or empty Name means all tables, not an error.
                Return ds.GetAllTablesSchemaDataTable(log)
            Else
                Return ds.GetSchemaDataTable(Name, log)
            End If
        End If
    End Function

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

End Class

<Name("Openrowset")>
<Obsolete("Lo terminaremos en setiembre 2026")>
Public Class OpenrowsetCronoView
    Implements ICronoView
    Implements IWithSourceLocation
    Implements DatabaseCronoView

    Public Const ViewName As String = "openrowset"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Sub New()

    End Sub
    Public Property DataFile As String
    Public Property FormatFile As String

    Public Property SourceFileLocation As ISharedLocation Implements IWithSourceLocation.SourceFileLocation
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Validates both file parameters, expands replacements, resolves them to file locations and
    ''' wraps the full paths in a SELECT * FROM OPENROWSET(BULK ..., FORMATFILE = ...) statement
    ''' aliased as data.
    ''' </summary>
    Public Function RenreVo(request As TranspileContext) As String Implements ICronoView.RenreVo
        ' Both parameters are required before any replacement runs; DataFile is checked first, so
        ' it is the one reported when both are missing.
        If Me.DataFile Is Nothing Then
            Throw New CronoException(String.Format(Language.Literals.TheDataFileParameterBetweenParenthesesMustBeSpecified, NameOf(DataFile)))
        End If
        If Me.FormatFile Is Nothing Then
            Throw New CronoException(String.Format(Language.Literals.TheFormatFileParameterBetweenParenthesesMustBeSpecified, NameOf(FormatFile)))
        End If
        Dim sharedContext = request.EngineContext
        ' Replacements from the engine context are expanded before the location lookup, so the
        ' path that is resolved is the expanded one.
        Dim dataFileValue = Me.DataFile.ApplyReplacements(sharedContext)
        Dim formatFileValue = Me.FormatFile.ApplyReplacements(sharedContext)
        Dim dataFileLocation = Me.GetFileLocation(dataFileValue, sharedContext)
        Dim formatFileLocation = Me.GetFileLocation(formatFileValue, sharedContext)
        If dataFileLocation Is Nothing Then
            ' The message quotes the raw DataFile text, not the expanded value that failed to
            ' resolve.
            Throw New CronoException(String.Format(Language.Literals.ParameterMustCorrespondToALocalPathAbsoluteOrRelativeParameterBetweenQuotes, NameOf(DataFile), Me.DataFile))
        End If

        If formatFileLocation Is Nothing Then
            Throw New CronoException(String.Format(Language.Literals.ParameterMustCorrespondToALocalPathAbsoluteOrRelativeParameterBetweenQuotes, NameOf(FormatFile), Me.FormatFile))
        End If
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("SELECT *")
        sb.AppendLine("FROM OPENROWSET(")
        Dim line As New List(Of String)
        ' Single quotes in the full path are doubled so it stays one SQL string literal, e.g.
        ' C:\a'b.csv becomes 'C:\a''b.csv'.
        line.Add(String.Format("BULK '{0}'", dataFileLocation.TryToFileInfo.FullName.Replace("'", "''")).NoTranslate)
        line.Add(String.Format("FORMATFILE = '{0}'", formatFileLocation.TryToFileInfo.FullName.Replace("'", "''")).NoTranslate)
        sb.AppendLine(line.JoinCommaLines.Tabulado)
        sb.AppendLine(") data")
        ' The generated SQL Server text is passed through FreeSqlToRenreVo, in the same way
        ' as FreeSqlCronoView.
        Return sb.ToString.FreeSqlToRenreVo
    End Function
End Class


<Name("crono$blocking")>
Public Class BlockingCronoView
    Inherits DialectSydadexView
    Implements DatabaseCronoView

    Public Const ViewName As String = "crono.blocking"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' These names match the aliases in SqlServerRenreVo, so callers can read the result columns
    ''' through them.
    ''' </summary>
    Public Const BlockerSessionIdColumnName As String = "blocker_session_id"
    Public Const BlockerLoginColumnName As String = "blocker_login"
    Public Const BlockerHostColumnName As String = "blocker_host"
    Public Const BlockerProgramColumnName As String = "blocker_program"
    Public Const BlockerStatusColumnName As String = "blocker_status"
    Public Const BlockerSqlColumnName As String = "blocker_sql"
    Public Const BlockedSessionIdColumnName As String = "blocked_session_id"
    Public Const BlockedLoginColumnName As String = "blocked_login"
    Public Const BlockedHostColumnName As String = "blocked_host"
    Public Const DatabaseNameColumnName As String = "database_name"
    Public Const WaitTypeColumnName As String = "wait_type"
    Public Const WaitSecondsColumnName As String = "wait_seconds"
    Public Const BlockedSqlColumnName As String = "blocked_sql"

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property SqlServerRenreVo As String
        Get
            ' Returns one row per request that is blocked by another session (blocking_session_id
            ' > 0). The inner joins drop rows whose blocker or blocked session is no longer
            ' listed. The left join looks for the blocker's own running request; when there is
            ' none, the status reads 'Idle (open transaction)' and blocker_sql comes out null.
            ' wait_time is in milliseconds, so 2500 becomes wait_seconds 2.5.
            Return (<sql>


SELECT
    er.blocking_session_id          AS blocker_session_id,
    es_blocker.login_name           AS blocker_login,
    es_blocker.host_name            AS blocker_host,
    es_blocker.program_name         AS blocker_program,
    CASE
        WHEN er_blocker.session_id IS NOT NULL THEN 'Active'
        ELSE 'Idle (open transaction)'
    END                             AS blocker_status,
    st_blocker.text                 AS blocker_sql,

    er.session_id                   AS blocked_session_id,
    es_blocked.login_name           AS blocked_login,
    es_blocked.host_name            AS blocked_host,
    DB_NAME(er.database_id)         AS database_name,
    er.wait_type,
    er.wait_time / 1000.0           AS wait_seconds,
    st_blocked.text                 AS blocked_sql

FROM sys.dm_exec_requests er
INNER JOIN sys.dm_exec_sessions es_blocker   ON er.blocking_session_id = es_blocker.session_id
INNER JOIN sys.dm_exec_sessions es_blocked   ON er.session_id          = es_blocked.session_id
LEFT  JOIN sys.dm_exec_requests er_blocker   ON er.blocking_session_id = er_blocker.session_id
OUTER APPLY sys.dm_exec_sql_text(er.sql_handle)         st_blocked
OUTER APPLY sys.dm_exec_sql_text(er_blocker.sql_handle) st_blocker

WHERE er.blocking_session_id > 0

</sql>).Value
        End Get
    End Property
End Class
