' Base class for engine-specific database access. Derived providers supply the connection,
' command, adapter and parameter objects. The base class opens connections with the source's
' connection string and offers a generic bulk copy that inserts one row at a time. Create picks
' the concrete subclass from the source's provider type and caches it.
Imports Sydadex.Sql
Imports System.Data.Common
Imports System.Text

Public MustInherit Class DataProvider
    ''' <summary>
    ''' Number of rows per transaction in DefaultBulkCopy: each time the running row count reaches a
    ''' multiple of this value, the open transaction is committed and a new one is begun.
    ''' </summary>
    Protected Const BATCH_SIZE As Integer = 100 * 1000

    Public ReadOnly Property SqlDialect As SqlDialect
        Get
            Return DataSource.Dialect
        End Get
    End Property

    Public Const DataTableDefaultName As String = "result"

    Public MustOverride Function NewConnection(log As StringBuilder) As DbConnection

    Public MustOverride Function NewConnection() As DbConnection

    Public MustOverride Function NewCommand() As DbCommand

    Public MustOverride Function NewDataAdapter() As DbDataAdapter

    Public MustOverride Function NewDbParameter() As DbParameter

    Public Overridable Function NewDataConnection() As IDataConnection
        Return New DbDataConnection(OpenConnection)
    End Function

    ''' <summary>
    ''' The caller owns the returned open connection and must dispose it; no log builder is passed
    ''' to NewConnection.
    ''' </summary>
    Public Function OpenConnection() As DbConnection
        Dim cnn = NewConnection(Nothing)
        cnn.ConnectionString = GetConnectionString()
        cnn.Open()
        Return cnn
    End Function

    Public Overridable Function GetConnectionString() As String
        Return DataSource.ActualConnectionString(Nothing)
    End Function

    Public Overridable Function ExecuteBulkCopy(reader As IDataReader, targetTable As Sql.IIdentifier, timeout As Integer, engine As EngineContext) As Long
        Return DefaultBulkCopy(reader,targetTable, timeout, engine)
    End Function

    Protected Function DefaultBulkCopy(reader As IDataReader, targetTable As Sql.IIdentifier, timeout As Integer, engine As EngineContext) As Long
        If Not engine Is Nothing Then engine.WriteText($"{Language.Literals.Warning.ToUpper}: {Language.Literals.ThisEngineDoesNotSupportBulkLoadItWillBeInsertedRowByRow}")
        Dim rowsCopied As Long = 0

        Using conn = OpenConnection()

            ' Column names come from the reader's fields in ordinal order, so the target table
            ' needs columns with those same names.
            Dim colNames As List(Of String) = Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetName(i)).ToList
            Dim quotedCols = colNames.JoinComma
            Dim placeholders As List(Of String) = ParamPlaceHolders(colNames).ToList
            Dim parameterNames As List(Of String) = ParamNames(colNames).ToList

            Dim targetTableName = targetTable.TableNameForDialect(DataSource.Dialect)
            ' With reader columns A, B, C and the default placeholders, this builds an INSERT into
            ' the target table with that column list and three ? markers.
            Dim insertSql = $"INSERT INTO {targetTableName} ({quotedCols}) VALUES ({placeholders.JoinComma})"

            Using cmd = conn.CreateDbCommand(insertSql)
                cmd.CommandTimeout = timeout
                ' Pre-create parameters once (outside the loop)
                For i = 0 To colNames.Count - 1
                    ' One parameter is created per column and reused for every row; parameter i is
                    ' filled from reader field i, so the parameter order must match the
                    ' placeholder order.
                    Dim p As DbParameter = NewDbParameter()
                    p.ParameterName = parameterNames(i)
                    cmd.Parameters.Add(p)
                Next
                Dim tran = conn.BeginTransaction
                cmd.Transaction = tran
                Dim rowsInBatch As Integer = 0

                Try
                    While reader.Read
                        For i = 0 To colNames.Count - 1
                            Dim value = reader.GetValue(i)
                            cmd.Parameters(i).Value = If(reader.IsDBNull(i), DBNull.Value, value)
                        Next
                        cmd.ExecuteNonQuery()
                        rowsCopied += 1
                        rowsInBatch += 1

                        ' Commit every BATCH_SIZE rows to avoid large transaction log / lock on mobile DBs
                        If rowsCopied Mod BATCH_SIZE = 0 Then
                            ' Example: 250,000 rows are committed here at 100,000 and at 200,000,
                            ' each followed by a progress message; the last 50,000 rows are
                            ' committed after the loop.
                            tran.Commit()
                            tran.Dispose()
                            If engine IsNot Nothing Then engine.WriteText(String.Format(Language.Literals.ParameterRowsProcessed, rowsCopied))
                            tran = conn.BeginTransaction
                            cmd.Transaction = tran
                            rowsInBatch = 0
                        End If
                    End While
                    tran.Commit()

                Catch
                    ' A failure rolls back only the current batch, and the exception is rethrown;
                    ' batches already committed stay in the target table.
                    tran.Rollback()
                    Throw
                Finally
                    tran.Dispose()
                End Try
            End Using
        End Using
        If engine IsNot Nothing Then engine.WriteText(String.Format(Language.Literals.ParameterRowsProcessed, rowsCopied))
        Return rowsCopied
    End Function

    Public Overridable Function ParamPlaceHolders(columnNames As IEnumerable(Of String)) As IEnumerable(Of String)
        ' By default each column gets a ? marker whatever its name; derived providers can override
        ' this to emit other markers.
        Return columnNames.Select(Function(c) "?")
    End Function

    Public Overridable Function ParamNames(columnNames As IEnumerable(Of String)) As IEnumerable(Of String)
        ' Parameter names default to the placeholders themselves, so overriding ParamPlaceHolders
        ' also changes the names unless this method is overridden too.
        Return ParamPlaceHolders(columnNames)
    End Function

    Public Shared Function CloneWithoutDefaultDatabase(ds As Sql.IDataSource) As Sql.IDataSource
        ' Only SQL Server sources are cloned, with Nothing as the default database; every other
        ' source is returned as the same instance.
        If TypeOf ds Is DatasourceSqlServer Then
            Return ds.CloneWithDefaultDatabase(Nothing)
        Else
            Return ds
        End If
    End Function

    Private Shared Dic As New System.Collections.Concurrent.ConcurrentDictionary(Of DataProviderType, Type)

    Protected ReadOnly DataSource As Sql.IDataSource

    Public Sub New(ds As Sql.IDataSource)
        Me.DataSource = ds
    End Sub

    Public Shared Function Create(ds As Sql.IDataSource) As DataProvider
        Dim providerType = ds.Cast(Of DataSourceBase).DataProviderType
        ' GetOrAdd stores whatever ConcreteTypeWithMark returns, including Nothing, so an
        ' unsupported provider type is searched for once and then throws on every later call.
        Dim T = Dic.GetOrAdd(providerType, Function(a) GetType(DataProvider).ConcreteTypeWithMark(providerType))
        If T Is Nothing Then Throw New NotImplementedException
        Return T.InvokeConstructor(ds)
    End Function

End Class
