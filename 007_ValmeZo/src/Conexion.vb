' Wraps one database connection whose provider is chosen from the data source. Through that
' provider it offers helpers that run statements and return counts, scalars, readers or tables.
' The constructor builds the connection, sets its string and opens it, so every helper can assume
' an open connection. DbCommand records each command it makes in LastCommand and is the path used
' by EjecutarSentencia, ExecuteNonQuery, ExecuteScalar, ExecuteReader and ExecuteQuery.
' GetCommand, ExecuteSelect and ExecuteTransaction build their commands without touching
' LastCommand. Dispose releases the connection.
Imports System.Data.Common
Imports System.Text
Imports Sydadex.Sql

''' <summary>
''' Conexión a una base de datos del motor SQL
''' </summary>
Public Class Conexion
    Implements IDisposable

    ''' <summary>
    ''' Provider picked once from the data source; every connection, command and data adapter here
    ''' comes from it.
    ''' </summary>
    Private ReadOnly Tecnologia As DataProvider

    Public Const DataTableDefaultName As String = "result"

    ''' <summary>
    ''' Handed to the provider when the connection is created; ExecuteQuery clears it first, so it
    ''' holds only output gathered since the last query.
    ''' </summary>
    Public ReadOnly Log As New StringBuilder

    Public ReadOnly Connection As DbConnection

    ''' <summary>
    ''' Overwritten by every DbCommand call, so it refers to the most recent command built through
    ''' that path.
    ''' </summary>
    Friend LastCommand As DbCommand

    Friend Sub New(ds As IDataSource)

        Me.Tecnologia = Global.ValmeZo.DataProvider.Create(ds)
        Me.Connection = Me.Tecnologia.NewConnection(Me.Log)
        ' The connection string has to be set before Open; a failed open throws out of the
        ' constructor.
        Me.Connection.ConnectionString = ActualConnectionString(ds)
        Me.Connection.Open()
    End Sub

    ''' <summary>
    ''' Cierra la conexión
    ''' </summary>
    Public Sub Close()
        Me.Connection.Close()
    End Sub

    ''' <summary>
    '''     INSERT, UPDATE, DELETE
    ''' </summary>
    ''' <returns>
    '''     Files affected
    ''' </returns>
    Public Function EjecutarSentencia(sentencia As String) As Integer

        ' Goes through DbCommand, so LastCommand is updated and leading semicolons are stripped;
        ' the count is whatever the provider reports.
        Return Me.DbCommand(sentencia).ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' Experimental
    ''' </summary>        
    Public Function GetSchemaTables() As DataTable

        Return Me.Connection.GetSchema("TABLES")
    End Function

    ''' <summary>
    ''' The text is kept unchanged, with no semicolon trimming. A timeout of 0 means no time limit
    ''' in ADO.NET.
    ''' </summary>
    Public Function GetCommand(commandText As String) As DbCommand

        Dim dbm As DbCommand = Me.Tecnologia.NewCommand
        dbm.Connection = Me.Connection
        dbm.CommandTimeout = 0
        dbm.CommandText = commandText

        Return dbm
    End Function

    Public Function DbCommand(sql As String) As DbCommand

        Me.LastCommand = Me.Tecnologia.NewCommand
        Me.LastCommand.Connection = Me.Connection
        ' Only leading semicolons are removed, e.g. ";;SELECT 1;" becomes "SELECT 1;".
        Me.LastCommand.CommandText = sql.TrimStart(";"c)
        Me.LastCommand.CommandTimeout = 0
        Return Me.LastCommand
    End Function

    Public Function ExecuteNonQuery(sql As String) As Integer

        Using dbc As DbCommand = Me.DbCommand(sql)
            Return dbc.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    '''     Execute a query that returns only one value of one row
    ''' </summary>
    Public Function ExecuteScalar(sql As String) As Object

        Using dbc As DbCommand = Me.DbCommand(sql)
            Return dbc.ExecuteScalar()
        End Using
    End Function

    Public Function ExecuteReader(sql As String, behaviour As CommandBehavior) As DbDataReader

        Using dbc As DbCommand = Me.DbCommand(sql)
            Return dbc.ExecuteReader(behaviour)
        End Using
    End Function

    Public Function ExecuteReader(sql As String) As DbDataReader

        Using dbc As DbCommand = Me.DbCommand(sql)
            Return dbc.ExecuteReader()
        End Using
    End Function

    ''' <summary>
    '''     SELECT
    ''' </summary>
    ''' <returns>
    ''' </returns>
    Public Function ExecuteQuery(sql As String, Optional maxRows As Integer? = Nothing) As DataTable

        Dim result As New DataTable(DataTableDefaultName)
        Me.Log.Clear()

        ' Without maxRows, DataSet.Load builds the columns and loads every row. With maxRows,
        ' columns are built from the schema table and rows are read one by one up to the limit.
        Using dbDataReader As DbDataReader = Me.ExecuteReader(sql)

            Dim schemaTable As DataTable = dbDataReader.GetSchemaTable()
            ' The provider's column metadata is kept under "TableSchema" so callers can read it
            ' from the returned table.
            result.ExtendedProperties.Add("TableSchema", schemaTable)

            If Not maxRows.HasValue Then

                ' The next line loads through result.DataSet, so the table has to belong to a data
                ' set first.
                result.AssignDataSet()
                result.DataSet.Load(dbDataReader, LoadOption.PreserveChanges, New DataTable() {result})

                For Each col As DataColumn In result.Columns
                    col.ReadOnly = False
                Next

            Else

                ' Made writable only so blank names can be replaced below; it is set back to
                ' read-only once the columns exist.
                schemaTable.Columns("ColumnName").ReadOnly = False

                Dim actions As New List(Of Action(Of Object()))

                For i As Integer = 0 To schemaTable.Rows.Count - 1
                    Dim noRow As DataRow = schemaTable.Rows(i)

                    Dim name As String = CStr(noRow("ColumnName"))
                    If name.IsNullOrEmpty Then
                        ' Names are 1-based by position, e.g. an unnamed third column becomes
                        ' "column_3".
                        name = $"column_{i + 1}"
                        noRow("ColumnName") = name
                    End If

                    Dim columnType As Type = GetType(Object)
                    If Not noRow.IsNull("DataType") Then
                        columnType = DirectCast(noRow("DataType"), Type)
                    End If

                    Dim col As DataColumn = result.Columns.Add(name, columnType)

                    ' Each column's non-null Transformation is collected and applied, in column
                    ' order, to every raw row array before that row is loaded.
                    Dim tranf As Action(Of Object()) = col.Transformation
                    If tranf IsNot Nothing Then
                        actions.Add(tranf)
                    End If

                    col.ReadOnly = False
                Next

                schemaTable.Columns("ColumnName").ReadOnly = True

                ' Read runs before the count test. With maxRows 2, rows one and two load, then a
                ' third Read happens and 2 = 2 ends the loop. A maxRows of 0 loads nothing, and a
                ' negative value never matches, so all rows load.
                While dbDataReader.Read() AndAlso result.Rows.Count <> maxRows
                    Dim ar(dbDataReader.FieldCount - 1) As Object
                    dbDataReader.GetValues(ar)
                    actions.ForEach(Sub(tranf) tranf.Invoke(ar))
                    ' Passing False leaves the loaded rows in the Added state.
                    result.LoadDataRow(ar, False)
                End While

            End If

        End Using

        Return result
    End Function

    ''' <summary>
    '''    Optimizada para select. No usa DataReader
    ''' </summary>
    Public Function ExecuteSelect(sql As String) As DataTable

        Dim dba As DbDataAdapter = Me.Tecnologia.NewDataAdapter
        Dim dt As New DataTable()
        ' Null or empty text returns an empty, unnamed table without using the connection. This
        ' command keeps the provider's default timeout, unlike the other paths, which set 0.
        If Not String.IsNullOrEmpty(sql) Then

            dba.SelectCommand = Me.Tecnologia.NewCommand
            dba.SelectCommand.Connection = Me.Connection
            dba.SelectCommand.CommandText = sql
            dba.Fill(dt)
        End If
        Return dt
    End Function

    Public Sub ExecuteTransaction(sql As String)

        Dim t As DbTransaction = Me.Connection.BeginTransaction()
        ' Built with GetCommand, so LastCommand is not updated; the command must be attached to
        ' the transaction before it runs.
        Dim cmd As DbCommand = Me.GetCommand(sql)
        cmd.Transaction = t
        cmd.ExecuteNonQuery()
        t.Commit()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Para detectar llamadas redundantes

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The connection is disposed only on an explicit Dispose; later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Connection?.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic agrega este código para implementar correctamente el modelo descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Ponga el código de limpieza en Dispose(ByVal disposing As Boolean).
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
