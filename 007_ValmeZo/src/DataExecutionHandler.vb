' Runs a request's SQL items against one connection taken from the handler's provider, either as
' non-queries that sum affected rows or as a batch whose last item fills a DataTable. Each item is
' stamped with start and end times, holds its command only while it runs, and records any
' exception before it is rethrown. Query results are loaded in one of three ways: a
' caller-supplied reader handler, a bulk DataSet load, or a row-by-row loop that honours MaxRows
' and marks the table as partial when it stops early.
Imports Sydadex.Sql
Imports Sydadex.Sql.CoreModule

Imports System

Public Class DataExecutionHandler

    Public Property Provider As DataProvider


    ''' <summary>
    ''' Instances come only from Create, which asks the data source for a provider bound to the
    ''' optional engine context.
    ''' </summary>
    Private Sub New(provider As DataProvider)
        Me.Provider = provider
    End Sub

    Public Shared Function Create(ds As IDataSource, Optional engine As EngineContext = Nothing) As DataExecutionHandler
        Return New DataExecutionHandler(ds.CreateDataProvider(engine))
    End Function


    ''' <summary>
    ''' All items share one connection that is disposed when the loop ends or an item throws, so a
    ''' failing item stops the rest of the batch.
    ''' </summary>
    Friend Function ExecuteNonQuery(req As RenreVoExecutionRequest, logger As Logger) As Integer?
        Using cnx = Provider.NewDataConnection
            Dim recordsAffected As Integer? = Nothing
            For Each item In req.Items
                Dim ret = ExecuteNonQuery(cnx, item, logger)
                ' The total stays Nothing until a counted item reports a value; items 3, Nothing
                ' and 5 give 8, and materialized-view items run but never add to the total.
                If ret.HasValue And Not item.IsMaterializedView Then recordsAffected = recordsAffected.ZeroIfNull + ret
            Next
            Return recordsAffected
        End Using
    End Function

    'ExecuteNonQueryAsync esta feo porque las conexiones que abren varios hilos que acceden al mismo objeto no llegan a cerrarse
    'Hay algun objeto reentrante que genera conflictos
    Private Shared Function ExecuteNonQuery(dbConnection As IDataConnection, request As SqlExecutionRequest, logger As Logger) As Integer?
        request.SetStartDate(logger, True)
        Dim sql = request.Sql
        Using cmd = dbConnection.ExecutionCommand(request)
            Try
                ' The command is attached to the request only while it runs and is cleared in
                ' Finally, before the Using disposes it.
                request.Command = cmd
                Dim value = cmd.ExecuteNonQuery(request.RenreVo?.TranspilingContext)
                ' A negative result leaves the request's earlier RecordsAffected in place and
                ' returns that value.
                If value >= 0 Then request.RecordsAffected = value
                Return request.RecordsAffected
            Catch ex As Exception
                request.Exception = ex
                Throw
            Finally
                request.Command = Nothing
                request.EndDate = DateTime.Now
            End Try
        End Using
    End Function

    Public Function ExecuteQuery(req As RenreVoExecutionRequest, logger As Logger) As DataTable
        Using cnx = Provider.NewDataConnection
            ' Every item except the last runs as a non-query on the same connection, and the last
            ' one produces the table, so req.Items must not be empty.
            For Each item In req.Items.AllButLast
                ExecuteNonQuery(cnx, item, logger)
            Next
            Dim ret = ExecuteQuery(cnx, req.Items.Last, logger, req.ReadOnlySchema)
            ret.SetExtendedProperty(TableExtendeProperties.RenreVo, req.RenreVo)
            Return ret
        End Using
    End Function

    Private Function ExecuteQuery(dbConnection As IDataConnection, req As SqlExecutionRequest, logger As Logger, schemaOnly As Boolean) As DataTable

        Dim sql = req.Sql
        Dim ret As New DataTable("result")
        ret.SetSqlDialect(req.SqlDialect)

        ' In schema-only mode the reader's schema table is returned instead of ret, tagged with
        ' the first locale found, and RecordsAffected is not set, although Finally still runs.
        Dim cb As CommandBehavior = If(schemaOnly, CommandBehavior.SchemaOnly, CommandBehavior.Default)
        Try
            req.SetStartDate(logger, False)
            Using cmd = dbConnection.ExecutionCommand(req)
                req.Command = cmd
                Using rdr = cmd.ExecuteReader(cb, req.RenreVo?.TranspilingContext)
                    Dim schema = rdr.GetSchemaTable
                    schema.SetSqlDialect(req.SqlDialect)
                    If schemaOnly Then
                        For Each row In schema.DataRows
                            Dim localeId = CreateTableBuilder.IdentifyLocaleId(rdr, row)
                            If localeId IsNot Nothing Then
                                schema.SetExtendedProperty(TableExtendeProperties.LocaleId, localeId.Value)
                                Exit For
                            End If
                        Next
                        Return schema
                    End If
                    Load(rdr, ret, schema, req, logger)
                End Using
            End Using
            ' When a DataReaderHandler consumed the reader, ret has no rows and this records 0.
            req.RecordsAffected = ret.Rows.Count
            Return ret
        Catch ex As Exception
            req.Exception = ex
            Throw
        Finally
            req.Command = Nothing
            req.EndDate = DateTime.Now
        End Try
    End Function

    Private Sub Load(reader As IDataReader, dt As DataTable, schema As DataTable, req As SqlExecutionRequest, logger As Logger)
        Dim maxRows = req.RenreVo.MaxRows
        dt.SetExtendedProperty(TableExtendeProperties.TableSchema, schema)
        Dim incompleteResults As Boolean = False
        ' A DataReaderHandler takes over the reader entirely, so dt gets no columns and is never
        ' marked as partial.
        If req.RenreVo.DataReaderHandler IsNot Nothing Then
            req.RenreVo.DataReaderHandler.Invoke(reader, logger)
        ElseIf maxRows Is Nothing AndAlso req.RenreVo.RowDataReaderHandler Is Nothing Then
            dt.AssignDataSet
            ' The bulk load is used only when there is no row limit and no row handler, and its
            ' columns are then made writable.
            dt.DataSet.Load(reader, LoadOption.PreserveChanges, dt)
            For Each col As DataColumn In dt.Columns
                col.ReadOnly = False
            Next
        Else
            ' ColumnName is unlocked so that unnamed columns can be given a name, then locked
            ' again. A third column with no name becomes column_3, and a null DataType falls back
            ' to Object.
            schema.Columns("ColumnName").ReadOnly = False
            For Each r In schema.DataRows
                Dim colName = r.GetColumnNameFromSchemaRow()
                If colName.IsNullOrEmpty Then
                    colName = String.Format("column_{0}", schema.DataRows.IndexOf(r) + 1)
                    r("ColumnName") = colName
                End If
                Dim columnType = r.GetItem(Of Type)("DataType").IfIsNull(GetType(Object))
                dt.Columns.Add(colName, columnType).ReadOnly = False
            Next
            schema.Columns("ColumnName").ReadOnly = True
            incompleteResults = LoadDataTable(reader, dt, req, logger)
        End If
        dt.SetExtendedProperty(TableExtendeProperties.PartialResults, incompleteResults)
        ' AcceptChanges turns rows added by LoadDataRow into unchanged rows.
        dt.AcceptChanges()
    End Sub

    Private Shared Function LoadDataTable(reader As IDataReader, dt As DataTable, req As SqlExecutionRequest, logger As Logger) As Boolean
        Dim maxRows = req.RenreVo.MaxRows
        Dim rowVersionColumn = dt.DataColumns.FirstOrDefault(Function(col) col.IsRowVersion)

        Dim rowVersionColumnIndex = 0
        If rowVersionColumn IsNot Nothing Then
            rowVersionColumn.DataType = GetType(Long)
            rowVersionColumnIndex = rowVersionColumn.Table.Columns.IndexOf(rowVersionColumn)
        End If

        ' The default action adds each row with LoadDataRow; a RowDataReaderHandler replaces it
        ' and decides for itself whether rows reach dt.
        Dim rdrAction As Action(Of DataTable, Object(), Logger) = If(req.RenreVo.RowDataReaderHandler, Sub(table As DataTable, row As Object(), l As Logger) table.LoadDataRow(row, False))

        While reader.Read
            ' The limit counts rows already in dt, after Read has fetched the next one. With
            ' MaxRows 100 and 150 rows, the 101st Read returns True as a partial result; with
            ' exactly 100 rows, Read fails and the result is False. A Nothing limit makes the
            ' comparison Nothing, so the row is never stopped.
            If dt.Rows.Count = maxRows Then Return True
            Dim values(reader.FieldCount - 1) As Object
            reader.GetValues(values)

            If rowVersionColumn IsNot Nothing Then
                ' Row-version values arrive as byte arrays and are stored as Long, matching the
                ' DataType set above.
                values(rowVersionColumnIndex) = CType(values(rowVersionColumnIndex), Byte()).ToLong
            End If

            rdrAction(dt, values, logger)
        End While
        Return False
    End Function

End Class
