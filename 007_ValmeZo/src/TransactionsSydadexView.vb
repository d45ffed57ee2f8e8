' Names the transactions view and fixes the column names of its result. Each constant matches, in
' order, an output column of the SQL Server query in the other part of this partial class, so code
' reading the view's rows can refer to them by constant.
Imports Sydadex.Sql

<Sydadex.Sql.Name("sydadex$transactions")>
Partial Public Class TransactionsSydadexView
    Inherits DialectSydadexView
    Implements Sydadex.Sql.DatabaseSydadexView

    Public Const ViewName As String = "sydadex.transactions"
    ''' <summary>
    ''' Built once from ViewName; this dotted form differs from the sydadex$transactions name in the
    ''' attribute.
    ''' </summary>
    Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier()

    Public Const SessionIdColumnName As String = "session_id"
    Public Const StatusColumnName As String = "status"
    Public Const NameColumnName As String = "name"
    Public Const CommandColumnName As String = "command"
    Public Const TransactionIdColumnName As String = "transaction_id"
    Public Const IsCurrentSessionColumnName As String = "is_current_session"
    Public Const HostNameColumnName As String = "host_name"
    Public Const ProgramNameColumnName As String = "program_name"
    Public Const LoginNameColumnName As String = "login_name"
    Public Const DatabaseNameColumnName As String = "database_name"
    Public Const StartedAtColumnName As String = "started_at"
    ''' <summary>
    ''' Whole seconds since the transaction began, from DATEDIFF against GETDATE.
    ''' </summary>
    Public Const OpenSecondsColumnName As String = "open_seconds"
    Public Const TransactionStateColumnName As String = "transaction_state"
    Public Const TransactionStateDescColumnName As String = "transaction_state_desc"
    Public Const TransactionTypeColumnName As String = "transaction_type"
    Public Const TransactionTypeDescColumnName As String = "transaction_type_desc"
    Public Const LogKbUsedColumnName As String = "log_kb_used"
    Public Const LogRecordsColumnName As String = "log_records"
    Public Const SessionStatusColumnName As String = "session_status"
    Public Const RequestStartTimeColumnName As String = "request_start_time"
    ''' <summary>
    ''' Request time converted from milliseconds, e.g. 2500 gives 2.5.
    ''' </summary>
    Public Const ElapsedSecondsColumnName As String = "elapsed_seconds"
    Public Const WaitTypeColumnName As String = "wait_type"
    Public Const WaitSecondsColumnName As String = "wait_seconds"
    Public Const BlockingSessionIdColumnName As String = "blocking_session_id"
    Public Const PercentCompleteColumnName As String = "percent_complete"
    Public Const EstimatedRemainingSecondsColumnName As String = "estimated_remaining_seconds"
    Public Const ReadsColumnName As String = "reads"
    Public Const WritesColumnName As String = "writes"
    Public Const LogicalReadsColumnName As String = "logical_reads"
    Public Const RowCountColumnName As String = "row_count"
    ''' <summary>
    ''' Character position derived from the request's byte offset, which is halved and made 1-based,
    ''' e.g. byte offset 20 gives 11.
    ''' </summary>
    Public Const StartOffsetColumnName As String = "start_offset"
    Public Const StatementLengthColumnName As String = "statement_length"
    Public Const CurrentStatementColumnName As String = "current_statement"
    ''' <summary>
    ''' Whole text of the batch, of which current_statement is a slice.
    ''' </summary>
    Public Const FullBatchColumnName As String = "full_batch"

End Class
