' Runs SQL statements and returns their last result as a DataTable. Invoke either downloads the
' table from the catalog's server endpoint or opens a provider connection. On that connection
' every statement but the last runs as a non-query, and the last is read into a table. Load picks
' the read strategy: a caller's reader handler, a direct DataSet load, or a row-by-row copy with
' an optional row limit that flags partial results. Each statement's SqlExecutionRequest receives
' its timing, command and any exception.
Imports System.Data
Imports Sydadex.Sql

Public Class QueryExecutionAction
    Inherits ExecutionAction

    ''' <summary>
    ''' The text is parsed into statements by ToStatements and is also kept as RenreVo.
    ''' </summary>
    Public Sub New(ds As IDataSource, renreVo As String)
        MyBase.New(renreVo, renreVo.ToStatements)
        Connection = ds
    End Sub

    Public Sub New(cat As ICommonCatalog, sentence As IQueryStatement)
        MyBase.New(sentence)
        Catalog = cat
    End Sub

    Public Sub New(ds As IDataSource, sentence As IStatement)
        MyBase.New(sentence)
        Connection = ds
    End Sub

    Public Function ExecuteQuery(engine As EngineContext) As DataTable
        ' Read once so the same answer decides both the catalog lookup before execution and the
        ' extended-property copy after it.
        Dim IsSigleQueryFromCatalog As Boolean = Me.IsSigleQueryFromCatalog

        ' The catalog is resolved only for a single catalog query that has none yet. A connection
        ' passed to the constructor is kept; otherwise the catalog's data source is used.
        If IsSigleQueryFromCatalog AndAlso Catalog Is Nothing Then
            Dim req As IQueryStatement = DirectCast(Sentences.Single, IQueryStatement)
            Catalog = req.GetCatalog(engine)
            If Connection Is Nothing Then
                Connection = Catalog.DataSource
            End If
        End If

        Dim dt As DataTable = Execute(Of DataTable)(engine)
        If Connection IsNot Nothing Then
            dt.SetSqlDialect(Connection.Dialect)
        End If
        ' Here RecordsAffected means the number of rows returned.
        RecordsAffected = dt.Rows.Count

        If IsSigleQueryFromCatalog Then
            Dim query As ISydadexConsulta = DirectCast(Sentences.Single, ISydadexConsulta)
            dt.UpdateExtendedPropertiesFrom(query)
        End If
        Return dt
    End Function

    Public Property MustUserseServerEndpoint As Boolean = False

    Public Overrides Function Invoke(Of T)(engine As EngineContext) As T
        Dim dt As DataTable
        ' A null catalog counts as not using server endpoints, so the method falls through to the
        ' connection path, which requires Connection.
        If (Catalog?.UsesServerEndPoints()).ByDefaultFalse Then
            dt = Catalog.ServerEndpoints.DataUrl.ToUri.DownloadDataTable(Me, engine)
        Else
            If Connection Is Nothing Then Throw New SydadexException(Language.Literals.TheConnectionIsNotDefined)
            Dim Provider As DataProvider = Connection.CreateDataProvider(engine)
            dt = Me.ExecuteQuery(Provider, engine)
        End If
        Return dt.Cast(Of T)()
    End Function

    ''' <summary>
    ''' Earlier statements run on the same connection as the final query, so anything they set up on
    ''' that connection is visible to it. The connection is disposed when the result is returned.
    ''' </summary>
    Public Function ExecuteQuery(provider As DataProvider, engine As EngineContext) As DataTable
        PrepareDatabaseExecution(engine)
        Using DbConnection As IDataConnection = provider.NewDataConnection
            For Each req In Items.AllButLast
                NonQueryExecutionAction.ExecuteNonQuery(DbConnection, req, engine)
            Next

            Dim dt As DataTable = ExecuteQuery(DbConnection, Items.Last, engine, ReadOnlySchema)
            dt.SetExtendedProperty(TableExtendeProperties.RenreVo, RenreVo)
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' If the reader's schema table has no rows, a second command runs the request with default
    ''' behaviour and its schema is used instead. Otherwise the rows are scanned, and only the first
    ''' locale id found is stored on the schema.
    ''' </summary>
    Private Function ReadSchemaOnly(reader As IDataReader, DbConnection As IDataConnection, req As SqlExecutionRequest, engine As EngineContext) As DataTable
        Dim schema As DataTable = reader.GetSchemaTable()
        schema.SetSqlDialect(req.SqlDialect)

        If schema.DataRows.IsEmpty Then
            Using cmd As IExecutionCommand = DbConnection.ExecutionCommand(req)
                Using drAux As System.Data.IDataReader = cmd.ExecuteReader(CommandBehavior.Default, engine)
                    schema = drAux.GetSchemaTable()
                    schema.SetSqlDialect(req.SqlDialect)
                End Using
            End Using
        Else
            For Each AuxRow As DataRow In schema.DataRows
                Dim ResultId As Integer? = CreateTableBuilder.IdentifyLocaleId(reader, AuxRow)
                If ResultId.HasValue Then
                    schema.SetExtendedProperty(TableExtendeProperties.LocaleId, ResultId.Value)
                    Exit For
                End If
            Next
        End If
        Return schema
    End Function

    ''' <summary>
    ''' Stamps the start on req, exposes the live command through req.Command, and clears it in
    ''' Finally. A failure is recorded on req and rethrown, and EndDate is set in every case. In
    ''' schema-only mode the schema table itself is returned from inside the Using, so
    ''' req.RecordsAffected is left unset.
    ''' </summary>
    Private Function ExecuteQuery(DbConnection As IDataConnection, req As SqlExecutionRequest, engine As EngineContext, schemaOnly As Boolean) As DataTable
        Dim CommandText As String = req.Sql
        Dim resultTable As DataTable = New DataTable("result")

        resultTable.SetSqlDialect(req.SqlDialect)

        Dim commandBehavior As CommandBehavior = If(schemaOnly, CommandBehavior.SchemaOnly, CommandBehavior.Default)

        Try

            req.SetStartDate(engine.Logger, False)
            Using iCmd As IExecutionCommand = DbConnection.ExecutionCommand(req)
                req.Command = iCmd
                Using reader As System.Data.IDataReader = iCmd.ExecuteReader(commandBehavior, engine)

                    Dim schema = ReadSchemaOnly(reader, DbConnection, req, engine)
                    If schemaOnly Then
                        Return schema
                    End If

                    Load(reader, resultTable, schema, req, engine)
                End Using
            End Using
            req.RecordsAffected = resultTable.Rows.Count
            Return resultTable
        Catch ex As Exception
            req.Exception = ex
            Throw
        Finally
            req.Command = Nothing
            req.EndDate = Date.Now
        End Try
    End Function

    ''' <summary>
    ''' A DataReaderHandler takes over the reader entirely and leaves dt unfilled. With no row limit
    ''' and no row handler, DataSet.Load fills dt directly, and its columns are then made writable.
    ''' </summary>
    Private Sub Load(reader As System.Data.IDataReader, dt As DataTable, schema As DataTable, req As SqlExecutionRequest, engine As EngineContext)
        Dim mr As Integer? = req.RenreVoRequest.MaxRows(engine)
        dt.SetExtendedProperty(TableExtendeProperties.TableSchema, schema)
        Dim partialResults As Boolean = False
        If req.DataReaderHandler IsNot Nothing Then
            req.DataReaderHandler.Invoke(reader, engine)
        ElseIf Not mr.HasValue AndAlso req.RowDataReaderHandler Is Nothing Then
            dt.AssignDataSet()
            dt.DataSet.Load(reader, LoadOption.PreserveChanges, {dt})
            For Each col As DataColumn In dt.Columns
                col.ReadOnly = False
            Next

        Else
            ' ColumnName is unlocked only so generated names can be written back, then locked
            ' again. An unnamed third column, for example, gets index 2 plus 1 and becomes
            ' column_3. A missing DataType falls back to Object.
            schema.Columns("ColumnName").ReadOnly = False
            For Each aux In schema.DataRows
                Dim ColumnName As String = aux.GetColumnNameFromSchemaRow
                If ColumnName.IsNullOrEmpty Then
                    ColumnName = String.Format("column_{0}", schema.DataRows.IndexOf(aux) + 1)
                    aux("ColumnName") = ColumnName
                End If
                Dim dataType = aux.GetItem(Of Type)("DataType").IfIsNull(GetType(Object))

                Dim col As DataColumn = dt.Columns.Add(ColumnName, dataType)
                col.ReadOnly = False
            Next
            schema.Columns("ColumnName").ReadOnly = True

            partialResults = LoadDataTable(reader, dt, req, engine)

        End If

        ' True only when LoadDataTable stopped at the row limit.
        dt.SetExtendedProperty(TableExtendeProperties.PartialResults, partialResults)
        ' Leaves every loaded row Unchanged rather than Added.
        dt.AcceptChanges()
    End Sub

    ''' <summary>
    ''' The limit is checked after a successful Read, so True means at least one row lay beyond it.
    ''' With MaxRows 2 and three rows, two are loaded and the third read returns True; with exactly
    ''' two rows the method returns False. The count is taken from dt.Rows, so a row handler that
    ''' adds no rows never reaches the limit.
    ''' </summary>
    Private Shared Function LoadDataTable(reader As System.Data.IDataReader, dt As DataTable, req As SqlExecutionRequest, engine As EngineContext) As Boolean
        Dim mr As Integer? = req.RenreVoRequest.MaxRows(engine)
        ' Only the first row-version column is handled. It is retyped to Long, and each raw byte
        ' array in it is converted with ToLong before the row is stored.
        Dim rowvColumn As DataColumn = dt.DataColumns.Where(Function(col As DataColumn) col.IsRowVersion).FirstOrDefault
        Dim rowvPosition As Integer = 0
        If rowvColumn IsNot Nothing Then
            rowvColumn.DataType = GetType(Long)
            rowvPosition = rowvColumn.Table.Columns.IndexOf(rowvColumn)
        End If
        Dim handler = req.RowDataReaderHandler
        If handler Is Nothing Then
            handler = Sub(table As DataTable, row As Object(), e As EngineContext)
                          ' LoadDataRow is called with acceptChanges False; Load accepts all rows
                          ' at the end.
                          table.LoadDataRow(row, False)
                      End Sub
        End If
        While reader.Read
            Dim count As Integer = dt.Rows.Count
            If mr.HasValue AndAlso count = mr Then
                Return True
            End If
            Dim row(reader.FieldCount - 1) As Object
            reader.GetValues(row)
            If rowvColumn IsNot Nothing Then
                row(rowvPosition) = DirectCast(row(rowvPosition), Byte()).ToLong
            End If
            handler(dt, row, engine)
        End While
        Return False
    End Function

End Class
