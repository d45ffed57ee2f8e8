' Supplies Npgsql objects for PostgreSQL and routes server notices into an optional log. Bulk copy
' uses binary COPY FROM STDIN. It resolves one Npgsql type per reader column before reading, then
' streams every row through the binary importer. The Redshift subclass reuses the factories but
' builds its connection string from short-lived serverless credentials, and it falls back to the
' generic bulk copy.
Imports ValmeZo
Imports Sydadex.Sql
Imports Npgsql
Imports System.Data.Common
Imports System.Data
Imports System.Text

<MarkAttribute(DataProviderType.PostgreSql)>
Public Class DataProviderPostgreSql : Inherits DataProvider

    Public Sub New(ds As IDataSource)
        MyBase.New(ds)
    End Sub

    ''' <summary>
    ''' Failures are handed to ExcepcionSilenciosa, and the method returns Nothing.
    ''' </summary>
    Public Overrides Function NewConnection() As DbConnection
        Try
            Return New NpgsqlConnection()
        Catch ex As Exception
            ex.ExcepcionSilenciosa()
        End Try
        Return Nothing
    End Function

    Public Overrides Function NewConnection(log As StringBuilder) As DbConnection
        Dim result As NpgsqlConnection = CType(NewConnection(), NpgsqlConnection)
        If log IsNot Nothing Then
            AddHandler result.Notice, Sub(sender As Object, args As NpgsqlNoticeEventArgs)
                                          ' Severity is upper-cased so matching ignores case.
                                          ' WARNING, NOTICE and INFO are logged as plain text,
                                          ' DEBUG and LOG are dropped, and any other severity is
                                          ' logged prefixed with its name.
                                          Select Case args.Notice.Severity.ToUpper
                                              Case "WARNING", "NOTICE", "INFO"
                                                  ' Mostrar el mensaje principal
                                                  log.AppendLine(args.Notice.MessageText)
                                                  ' Si hay detalles, mostrarlos indentados
                                                  If Not String.IsNullOrEmpty(args.Notice.Detail) Then
                                                      log.AppendLine($"{vbTab}{Language.Literals.Details}: {args.Notice.Detail}")
                                                  End If
                                              Case "DEBUG", "LOG"
                                              Case Else
                                                  log.AppendLine(String.Format("{0} {1}", args.Notice.Severity, args.Notice.MessageText))
                                          End Select
                                      End Sub
        End If
        Return result
    End Function

    Public Overrides Function NewCommand() As DbCommand
        Return New NpgsqlCommand()
    End Function

    Public Overrides Function NewDataAdapter() As DbDataAdapter
        Return New NpgsqlDataAdapter()
    End Function

    Public Overrides Function NewDbParameter() As DbParameter
        Return New NpgsqlParameter()
    End Function

    Public Overrides Function ExecuteBulkCopy(reader As IDataReader,
                                              targetTable As Sql.IIdentifier,
                                              timeout As Integer, engine As EngineContext) As Long
        Dim log = engine.Logger
        Using cn = CType(OpenConnection, NpgsqlConnection)
            Dim rowCount As Integer = 0
            ' The table name is rendered for the data source's dialect. The column list uses
            ' reader names unquoted and in reader order, so the reader's ordinals define the COPY
            ' column order.
            Dim tableName = targetTable.TableNameForDialect(DataSource.Dialect)
            Dim fieldCount = reader.FieldCount
            Dim types(0 To fieldCount - 1) As NpgsqlTypes.NpgsqlDbType
            ' Types are resolved up front, so an unsupported column type throws
            ' NotSupportedException before the COPY starts and before any row is sent.
            For i = 0 To fieldCount - 1
                Dim t = reader.GetFieldType(i)
                types(i) = GetNpgsqlDbType(t)
            Next
            Using writer = cn.BeginBinaryImport($"COPY {tableName} ({GetColumnNames(reader)}) FROM STDIN (FORMAT BINARY)".NoTranslate)
                While reader.Read()
                    writer.StartRow()
                    rowCount += 1
                    For i = 0 To fieldCount - 1
                        If reader.IsDBNull(i) Then
                            writer.WriteNull()
                        Else
                            Dim value = reader.GetValue(i)
                            ' Npgsql rejects UTC-kind DateTime values for Timestamp (without time
                            ' zone) columns, so the kind is cleared while the clock value stays
                            ' the same.
                            If TypeOf value Is DateTime Then
                                value = DateTime.SpecifyKind(DirectCast(value, DateTime), System.DateTimeKind.Unspecified)
                            End If
                            writer.Write(value, types(i))
                        End If
                    Next
                    If rowCount Mod 100000 = 0 AndAlso engine IsNot Nothing Then engine.WriteText(String.Format(Language.Literals.ParameterRowsProcessed, rowCount))
                End While
                If engine IsNot Nothing Then engine.WriteText(String.Format(Language.Literals.ParameterRowsProcessed, rowCount))
                ' Complete commits the COPY and returns the number of rows imported. Leaving the
                ' Using block without calling it cancels the import, so an exception mid-stream
                ' imports nothing.
                Return CLng(writer.Complete())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Byte widens to Smallint because PostgreSQL has no one-byte integer type. DateTime maps to
    ''' Timestamp, which matches the kind change made while writing.
    ''' </summary>
    Private Shared Function GetNpgsqlDbType(t As Type) As NpgsqlTypes.NpgsqlDbType
        Select Case t
            Case GetType(Boolean) : Return NpgsqlTypes.NpgsqlDbType.Boolean
            Case GetType(Byte), GetType(Short) : Return NpgsqlTypes.NpgsqlDbType.Smallint
            Case GetType(Integer) : Return NpgsqlTypes.NpgsqlDbType.Integer
            Case GetType(Long) : Return NpgsqlTypes.NpgsqlDbType.Bigint
            Case GetType(Single) : Return NpgsqlTypes.NpgsqlDbType.Real
            Case GetType(Double) : Return NpgsqlTypes.NpgsqlDbType.Double
            Case GetType(Decimal) : Return NpgsqlTypes.NpgsqlDbType.Numeric
            Case GetType(String) : Return NpgsqlTypes.NpgsqlDbType.Text
            Case GetType(DateTime) : Return NpgsqlTypes.NpgsqlDbType.Timestamp
            Case GetType(DateTimeOffset) : Return NpgsqlTypes.NpgsqlDbType.TimestampTz
            Case GetType(TimeSpan) : Return NpgsqlTypes.NpgsqlDbType.Time
            Case GetType(Guid) : Return NpgsqlTypes.NpgsqlDbType.Uuid
            Case GetType(Byte()) : Return NpgsqlTypes.NpgsqlDbType.Bytea
            Case Else
                Throw New NotSupportedException(String.Format(Language.Literals.UnsupportedDotNetTypeInBulkToParameterColonParameter, "Postgres", t.FullName))
        End Select
    End Function

    ''' <summary>
    ''' Joins the names with comma and space exactly as the reader reports them, for example Id,
    ''' Name.
    ''' </summary>
    Private Function GetColumnNames(reader As IDataReader) As String
        Return String.Join(", ", Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetName(i)))
    End Function

    ''' <summary>
    ''' Matches PostgreSQL's positional syntax: two columns give $1 and $2.
    ''' </summary>
    Public Overrides Function ParamPlaceHolders(columnNames As IEnumerable(Of String)) As IEnumerable(Of String)
        Return Enumerable.Range(1, columnNames.Count).Select(Function(i) $"${i}")
    End Function

    ''' <summary>
    ''' Returns one Nothing per column, so the parameters stay unnamed and are bound by position to
    ''' $1, $2 and so on.
    ''' </summary>
    Public Overrides Function ParamNames(columnNames As IEnumerable(Of String)) As IEnumerable(Of String)
        Return columnNames.Select(Function(c) Nothing)
    End Function

End Class

<MarkAttribute(DataProviderType.REDSHIFT)>
Public Class DataProviderRedShift : Inherits DataProviderPostgreSql

    Public Sub New(ds As IDataSource)
        MyBase.New(ds)
    End Sub

    ''' <summary>
    ''' The workgroup is the first dot-separated label of Host, so a.b.c gives a. Temporary database
    ''' credentials are requested for that workgroup and database, valid for 900 seconds (15
    ''' minutes). The call blocks until they arrive.
    ''' </summary>
    Public Overrides Function GetConnectionString() As String
        Dim ds = DirectCast(DataSource, DataSourceRedshift)
        Dim workgroupName = ds.Host.Split(".").First
        Dim client As New AmazonClient(ds.Credentials)
        ' The serverless client takes its credentials and region from an AmazonClient built on the
        ' data source's credentials. It is disposed once the connection string is built.
        Using rs As New Amazon.RedshiftServerless.AmazonRedshiftServerlessClient(client.Credentials, client.Region)
            Dim req As New Amazon.RedshiftServerless.Model.GetCredentialsRequest With {
                .WorkgroupName = workgroupName,
                .DbName = ds.Database,
                .DurationSeconds = 900
            }
            Dim resp = rs.GetCredentialsAsync(req).SyncResult()
            Return ds.BuildConnectionString(resp.DbUser, resp.DbPassword)
        End Using
    End Function

    ''' <summary>
    ''' Replaces the inherited binary COPY with DataProvider's generic DefaultBulkCopy, passing
    ''' every argument through unchanged.
    ''' </summary>
    Public Overrides Function ExecuteBulkCopy(reader As IDataReader, targetTable As Sql.IIdentifier, timeout As Integer, engine As EngineContext) As Long
        'REDSHIFT NO SOPORTA BINARY IMPORT AUNQUE USE EL PQ. SE HIZO LA FUNCION ESPECIAL PARA POSTGRESQL
        Return MyBase.DefaultBulkCopy(reader, targetTable, timeout, engine)
    End Function

End Class
