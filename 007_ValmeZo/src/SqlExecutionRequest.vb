' Holds one SQL text together with its execution record: start and end times, row count, the
' command while it runs, and any exception. It is created either from an ExecutionAction, taking
' the dialect from its connection, or from a RenreVoExecutionRequest with an explicit dialect.
' Only the first route sets RenreVoRequest, which supplies the reader handlers and the max-row
' setting. SqlInfo renders the SQL text and this record as SQL-comment log text.
Imports Sydadex.Sql

''' <summary>
''' Clase de enlace y log entre las clases ExecutionAction y DataBaseExecutionAction
''' </summary>
Public Class SqlExecutionRequest

    Public ReadOnly Property SqlDialect As SqlDialect

    Public ReadOnly Property Sql As String

    Public Property StartDate As Date?

    ''' <summary>
    ''' Also records whether the request is a non-query, and writes a start message when a logger is
    ''' given.
    ''' </summary>
    Public Sub SetStartDate(logger As Logger, isnonQuery As Boolean)
        Me.StartDate = Date.Now
        Me.IsNonquery = isnonQuery
        If logger IsNot Nothing Then
            Dim louMensaje As New StartsSqlExecutionLogMessage(Me)
            logger.WriteLine(louMensaje)
        End If
    End Sub

    Public Property EndDate As Date?

    Public Property RecordsAffected As Integer?

    Public Property RenreVoRequest As ExecutionAction

    Public Property Command As IExecutionCommand

    Public Property Exception As Exception

    Public Property IsNonquery As Boolean

    ''' <summary>The older owner of the request (DataExecutionHandler runs its items), when it is not an ExecutionAction.</summary>
    Public Property RenreVo As RenreVoExecutionRequest

    Friend Sub New(request As RenreVoExecutionRequest, sql As String, dialect As SqlDialect)
        Me.RenreVo = request
        _Sql = sql
        _SqlDialect = dialect
    End Sub

    Friend Sub New(renrevo As ExecutionAction, sql As String)
        Me.RenreVoRequest = renrevo
        _Sql = sql
        ' The dialect stays Nothing when the action has no connection yet.
        If renrevo.Connection IsNot Nothing Then
            _SqlDialect = renrevo.Connection.Dialect
        End If
    End Sub

    ''' <summary>
    ''' Returns a zero TimeSpan until EndDate is set. Once EndDate is set, StartDate must be set
    ''' too, because its Value is read. A start at 10:00:00 and an end at 10:00:02.5 give 2.5
    ''' seconds.
    ''' </summary>
    Public ReadOnly Property Duration As TimeSpan
        Get
            If EndDate.HasValue Then
                Return EndDate.Value.Subtract(StartDate.Value)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property RowDataReaderHandler As Action(Of DataTable, Object(), EngineContext)
        Get
            ' Nothing when the request was created from a RenreVoExecutionRequest, because
            ' RenreVoRequest is then unset.
            Return RenreVoRequest?.RowDataReaderHandler
        End Get

    End Property

    Public ReadOnly Property DataReaderHandler As Action(Of System.Data.IDataReader, EngineContext)
        Get
            Return RenreVoRequest?.DataReaderHandler
        End Get

    End Property

    ''' <summary>
    ''' After a start, it writes the start time, and the end time, total seconds and row count only
    ''' once the request has ended. Before a start, it uses the owner's CommentInfo if the owner has
    ''' exactly one item and has started; otherwise it writes the not-started line. An exception
    ''' message is appended between ERROR markers after being turned into SQL comments.
    ''' </summary>
    Public ReadOnly Property SqlInfo As String
        Get
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Me.Sql)
            sb.AppendLine()

            If StartDate.HasValue Then
                sb.AppendLine(String.Format(Language.Literals.DoubleHyphenStartTimeColonParameter, If(StartDate.HasValue, StartDate.Value.ToIsoFormatWithTime, String.Empty)))
                If EndDate.HasValue Then
                    sb.AppendLine(String.Format(Language.Literals.DoubleHyphenEndTimeColonParameter, If(EndDate.HasValue, EndDate.Value.ToIsoFormatWithTime, String.Empty)))
                    sb.AppendLine(String.Format(Language.Literals.DoubleHyphenTotalTimeColonParameterSeconds, Duration.TotalSeconds))

                    If RecordsAffected.HasValue Then
                        sb.AppendLine(String.Format(Language.Literals.DoubleHyphenNumberOfRecordsColonParameter, RecordsAffected))
                    End If
                End If

            ElseIf RenreVoRequest IsNot Nothing AndAlso RenreVoRequest.Items.Count = 1 AndAlso RenreVoRequest.StartDate.HasValue Then
                sb.AppendLine(RenreVoRequest.CommentInfo)

            Else
                sb.AppendLine(Language.Literals.DoubleHypensQueryExecutionHasNotStarted)
            End If

            If Me.Exception IsNot Nothing Then
                sb.AppendLine()
                sb.AppendLine("-- ERROR --")
                sb.AppendLine(Me.Exception.Message.CommentSql)
                sb.AppendLine("-- ERROR --")
            End If
            sb.AppendLine()

            Return sb.ToString
        End Get
    End Property

    ''' <summary>
    ''' Detected only by a literal leading comment marker in the SQL text.
    ''' </summary>
    Public ReadOnly Property IsMaterializedView As Boolean
        Get
            Return Me.Sql.StartsWith(NoTranslate("-- Materialized query"))
        End Get

    End Property

End Class
