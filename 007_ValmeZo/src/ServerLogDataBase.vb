' Writes server log entries to the crono.SERVER_LOGS table. CreateClause produces the script that
' creates the schema and the table, and Insert builds an INSERT statement as literal SQL text and
' runs it through ExecuteNonQuery on an EngineContext that wraps the data source. Both statements
' use the same column-name constants, so renaming a constant changes the DDL and the INSERT
' together. The id and log date columns are never written by Insert; the IDENTITY and getDate()
' default fill them in.
Imports Sydadex.Sql

Public Module ServerLogDataBase
    Private Const LogTableSchema As String = "crono"
    Private Const LogTableName As String = "SERVER_LOGS"

    Private Const IdField As String = "id_log"
    Private Const EventTypeField As String = "event_type"
    Private Const UserNameField As String = "username"
    Private Const IpAddressField As String = "ip_address"
    Private Const RequestField As String = "request"
    Private Const ParametersField As String = "parameters"
    Private Const LogDateField As String = "log_date"
    Private Const CommentField As String = "comment"
    Private Const ServerVersionField As String = "server_version"

    Public ReadOnly Property CreateClause As String
        Get
            Dim sql As New Text.StringBuilder
            sql.AppendLine($"CREATE SCHEMA IF NOT EXISTS {LogTableSchema};")
            sql.AppendLine($"Create Or ALTER TABLE {LogTableSchema}.{LogTableName}(")
            sql.AppendLine($"#{IdField} int IDENTITY(1,1),")
            sql.AppendLine($"{EventTypeField} varchar(25),")
            sql.AppendLine($"{UserNameField} varchar(50),")
            sql.AppendLine($"{IpAddressField} varchar(15),")
            sql.AppendLine($"{RequestField} varchar(250),")
            sql.AppendLine($"{ParametersField} varchar(max),")
            ' The default of getDate() is what timestamps each row, because Insert leaves this
            ' column out.
            sql.AppendLine($"{LogDateField} datetime {vbTab}{vbTab}NOT NULL default getDate(),")
            sql.AppendLine($"{CommentField} varchar(max),")
            sql.AppendLine($"{ServerVersionField} varchar(15)")
            sql.AppendLine($")")
            Return sql.ToString
        End Get
    End Property

    Public Sub Insert(ds As IDataSource, eventType As EventType, userName As String, ip As String, request As String, parameters As String, comment As String, serverVersion As String)
        ' Without a data source the entry is silently not logged, and no error is raised.
        If ds Is Nothing Then Return
        ' The enum is interpolated by its name, so EventType.Request becomes 'Request', not 1. The
        ' other values are passed through SQLString.
        Dim sql As String = $"INSERT INTO {LogTableSchema}.{LogTableName}({EventTypeField}, {UserNameField}, {IpAddressField}, {RequestField}, {ParametersField}, {CommentField}, {ServerVersionField})
                                VALUES ('{eventType}', 
                                        {SQLString(userName)}, 
                                        {SQLString(ip)}, 
                                        {SQLString(request)}, 
                                        {SQLString(parameters)}, 
                                        {SQLString(comment)},
                                        {SQLString(serverVersion)})"
        sql.ExecuteNonQuery(New EngineContext With {.Connection = ds})
    End Sub

    Public Enum EventType
        ServerEvent = 0
        Request = 1
        Exception = 2
    End Enum

    ''' <summary>
    ''' Empty or null input becomes an unquoted NULL. Otherwise single quotes are doubled and the
    ''' text is wrapped in quotes, so it's becomes 'it''s'.
    ''' </summary>
    Private Function SQLString(value As String) As String
        If value.IsNullOrEmpty Then Return "NULL"
        Return $"'{value.Replace("'", "''")}'"
    End Function

End Module
