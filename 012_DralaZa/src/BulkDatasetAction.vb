' Loads each DataTable of a DataSet into SQL Server tables under one schema. BulkDatasetAction
' reads the DataSet from Dataset only when Data was not set beforehand, ensures the schema exists,
' and runs one BulkDataTableAction per table with the same clean mode and connection.
' BulkDataTableAction cleans the target, creates it from the DataTable's columns, streams the rows
' with SqlBulkCopy mapped by column name, and then drops its reference to the rows.
Imports System.Data
Imports System.Data.SqlClient
Imports ValmeZo
Imports Sydadex.Sql

<SDL("BULK DATASET"), Category("Bulk")>
Public Class BulkDatasetAction
    Inherits EngineAction

    Public Property Dataset As IFileLocation



    Public Property TargetSchema As String
    Public Property TablePrefix As String

    Public Property Connection As IDataSource

    ''' <summary>
    ''' This default CleanTable differs from BulkDataTableAction's own default, Localize, and is
    ''' passed down to every table.
    ''' </summary>
    Public Sub New()
        CleanMode = CleanTableMode.CleanTable
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)

        ' A preset Data skips reading, so Dataset is required only when Data is absent.
        If Data Is Nothing Then
            If Dataset Is Nothing Then
                Throw New ArgumentNullException(Language.Literals.DatasetLocationNotSpecified)
            End If

            Data = Dataset.ReadDataset(engine)
            Logger.WriteLine(Language.Literals.DatasetRead)
        End If

        If TargetSchema Is Nothing Then
            Throw New ArgumentNullException(Language.Literals.TargetSchemaNotSpecified)
        End If

        ' Connection is used directly here, so it has to be set before Invoke. The per-table
        ' actions receive the same data source.
        Connection.CreateSchemaIfNotExist(TargetSchema, engine)

        For Each tbl As DataTable In Data.Tables
            ' A null prefix counts as empty. For example, prefix stg_ and table Orders give
            ' stg_Orders, and each part is bracketed by EncorchetaSiToca when that applies.
            Dim tn = (TablePrefix.EmptyIfNull & tbl.TableName).EncorchetaSiToca
            Dim target = $"{TargetSchema.EncorchetaSiToca}.{tn}"

            Dim bulkTable = New BulkDataTableAction With {.Data = tbl, .CleanMode = CleanMode, .TargetTable = target.ToIdentifier, .Connection = Connection}
            engine.Execute(bulkTable)
        Next

    End Sub

    Public Property CleanMode As CleanTableMode
    Public Property Data As DataSet

End Class

Public Class BulkDataTableAction
    Inherits EngineAction

    Property Description As String

    Property CleanMode As CleanTableMode = CleanTableMode.Localize
    Property Connection As IDataSource

    Property Data As DataTable
        Set(value As DataTable)
            _Data = value
            ' SourceTableName follows the table's name, and assigning Nothing keeps the previous
            ' name.
            If value IsNot Nothing Then
                SourceTableName = value.TableName
            End If
        End Set
        Get
            Return _Data
        End Get
    End Property
    Private _Data As DataTable

    Friend SourceTableName As String
    Friend Columns As IEnumerable(Of String)

    Property BatchSize As Integer = 0
    Property TargetTable As IIdentifier

    Public Overrides Sub Invoke(engine As EngineContext)

        ' Falls back to the engine's connection when none is set. The create statement and the
        ' bulk copy both go to ActualDatasource.
        Dim ds As IDataSource = If(Connection IsNot Nothing, Connection, engine.Connection)
        Dim ConnStr As IDataSource = ds.ActualDatasource

        ' CleanTable
        CleanTableAcion.Execute(TargetTable.FullName, CleanMode, ds, engine)

        ' Create Table
        Dim sqlCreateTable As String = CreateTableBuilder.GetCreateTable(Me.Data, TargetTable)
        ExecuteNonQuery(ConnStr, sqlCreateTable, engine)

        ' Insert
        Using reader = New DataTableReader(Me.Data)
            Dim bulk As New SqlBulkCopy(ConnStr.ActualConnectionString, SqlBulkCopyOptions.Default)
            ' A value of 0 keeps SqlBulkCopy's default batching.
            If BatchSize <> 0 Then
                bulk.BatchSize = BatchSize
            End If
            ' For SqlBulkCopy a timeout of 0 means no time limit.
            bulk.BulkCopyTimeout = 0
            For Each c As DataColumn In Me.Data.Columns()
                ' Mapping by name means the DataTable's column order need not match the target
                ' table's.
                bulk.ColumnMappings.Add(c.ColumnName, c.ColumnName)
            Next

            ' Records the loaded column names, which Friend access lets other code in the assembly
            ' read.
            Columns = Me.Data.Columns.Cast(Of Object).Select(Function(dc) CType(dc, DataColumn)).Select(Function(dc) dc.ColumnName).ToList

            bulk.DestinationTableName = TargetTable.FullName
            Try
                bulk.WriteToServer(reader)

            Catch e As Exception
                Logger.WriteLine(String.Format(Language.Literals.ErrorReadingWritingColonParameter, TargetTable.FullName), MessageStyle.ConsoleError)
                ' Logs the target name before passing the exception on to the engine.
                Throw e
            End Try
        End Using

        Logger.WriteLine(String.Format(Language.Literals.PerformedBulkInsertOnParameter, TargetTable.FullName))
        ' Releases the rows after loading. SourceTableName keeps its value because the setter
        ' ignores Nothing.
        Data = Nothing

    End Sub

    Public Overrides Function ToString() As String
        ' A non-empty Description replaces the base text.
        If Description.IsNullOrEmpty Then
            Return MyBase.ToString()
        Else
            Return Description
        End If
    End Function

End Class
