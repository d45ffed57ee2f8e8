' Copies an in-memory DataTable into a SQL Server table. The target is first cleaned according to
' CleanMode, then created from the table's columns, then filled by SqlBulkCopy with each column
' mapped to the same name. The connection is Connection, or the engine's connection when
' Connection is not set. It is resolved to an actual data source that runs the create statement
' and supplies the connection string. Data is cleared only after a successful write.
Imports Sydadex.Sql
Imports Microsoft.Data.SqlClient

Public Class BulkDataTableAction
    Inherits EngineAction

    Public Property Description As String
    Public Property CleanMode As CleanTableMode = CleanTableMode.Truncate
    Public Property Connection As IDataSource

    Public Property Data As DataTable
        Set(value As DataTable)
            _Data = value
            ' Assigning Nothing leaves the previous SourceTableName in place.
            If Not _Data Is Nothing Then SourceTableName = _Data.TableName
        End Set
        Get
            Return _Data
        End Get
    End Property

    Friend SourceTableName As String
    Friend Columns As IEnumerable(Of String)
    Public Property BatchSize As Integer = 0
    Public Property TargetTable As IIdentifier

    Sub New()
    End Sub

    ''' <summary>
    ''' Drops object-typed columns from the copy and defaults to dropping the target table, while
    ''' the property default is Truncate.
    ''' </summary>
    Sub New(targetConnection As DatasourceSqlServer, dt As DataTable, Optional tableCleanMode As CleanTableMode = CleanTableMode.Drop)
        MyBase.New()
        Me.Connection = targetConnection
        Me.Data = dt.CopyWithoutObjectColumns
        Me.CleanMode = tableCleanMode
        Me.TargetTable = dt.TableIdentifier
    End Sub

    Private _Data As DataTable

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim cn = Connection.IfIsNull(engine.Connection)
        Dim actual = cn.ActualDatasource(engine)
        CleanTableAcion.Execute(TargetTable.FullName, Me.CleanMode, cn, engine)

        Dim targetCreateTable = TargetTable.CreateTableRenreVo(Data)
        actual.ExecuteNonQuery(targetCreateTable, engine)

        Using dataReader As DataTableReader = New DataTableReader(Data)
            Dim bulkCopy = New SqlBulkCopy(actual.ActualConnectionString(engine))
            ' A BatchSize of 0 keeps SqlBulkCopy's default of sending all rows as one batch.
            If BatchSize <> 0 Then bulkCopy.BatchSize = BatchSize
            ' Zero disables the bulk copy timeout, so large loads are not cut off.
            bulkCopy.BulkCopyTimeout = 0

            For Each c As DataColumn In Data.Columns
                bulkCopy.ColumnMappings.Add(c.ColumnName, c.ColumnName)
            Next

            ' Records the copied column names for readers of this action after the run.
            Columns = Data.Columns.Cast(Of Object).Select(Function(dc) CType(dc, DataColumn)).Select(Function(dc) dc.ColumnName).ToList

            bulkCopy.DestinationTableName = Me.TargetTable.FullName
            Try
                bulkCopy.WriteToServer(dataReader)
            Catch ex As Exception
                ' The error is logged with the target name and rethrown, so the caller still sees
                ' the failure and Data is kept.
                engine.WriteError(String.Format(Language.Literals.ErrorReadingWritingColonParameter, Me.TargetTable.FullName), ex)
                Throw
            End Try
        End Using

        engine.WriteText(String.Format(Language.Literals.PerformedBulkInsertOnParameter, TargetTable.FullName))
        ' Releases the copied rows once the insert is reported.
        Me.Data = Nothing
    End Sub

    Public Overrides Function ToString() As String
        Return If(Description.IsNullOrEmpty, MyBase.ToString(), Description)
    End Function
End Class
