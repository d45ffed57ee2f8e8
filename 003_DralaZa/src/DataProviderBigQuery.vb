' Connects the data-provider layer to Google BigQuery, which has no ADO.NET connection string or
' command objects. The connection, command, adapter and parameter factories therefore throw.
' Instead, CreateClient builds a BigQueryClient from the data source's service-account
' credentials. NewDataConnection wraps such a client, and ExecuteBulkCopy streams reader rows into
' a table in batches through InsertRows.
Imports ValmeZo
Imports Sydadex.Sql
Imports ValmeZo.Language
Imports System.Data.Common
Imports Google.Apis.Bigquery.v2.Data
Imports Google.Cloud.BigQuery.V2
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Bigquery.v2

<MarkAttribute(DataProviderType.BigQuery)>
Public Class DataProviderBigQuery : Inherits DataProvider

    Public Sub New(ds As IDataSource)
        MyBase.New(ds)
    End Sub

    Public Overrides Function NewConnection(log As System.Text.StringBuilder) As DbConnection
        Throw New NotExpectedException() 'NO TIENE CADENA DE CONEXIÓN
    End Function

    Public Overrides Function NewConnection() As DbConnection
        Throw New NotExpectedException() 'NO TIENE CADENA DE CONEXIÓN
    End Function

    Public Overrides Function NewCommand() As DbCommand
        Throw New NotExpectedException() 'NO TIENE COMANDOS
    End Function

    Public Overrides Function NewDataAdapter() As DbDataAdapter
        Throw New NotExpectedException() 'NO TIENE COMANDOS
    End Function

    Public Overrides Function NewDbParameter() As DbParameter
        Throw New NotExpectedException() 'NO TIENE COMANDOS
    End Function

    Public Overrides Function NewDataConnection() As IDataConnection
        Return New BigQueryDataConnection(CreateClient(DirectCast(DataSource, DataSourceBigQuery)))
    End Function

    ''' <summary>
    ''' Builds a service-account credential from the data source's client email and private key,
    ''' limited to the BigQuery scope. It then creates a client for the data source's project whose
    ''' default location is the data source's region. Each call creates a new client.
    ''' </summary>
    Friend Shared Function CreateClient(ds As DataSourceBigQuery) As BigQueryClient
        Dim googleCredential = New ServiceAccountCredential(New ServiceAccountCredential.Initializer(ds.Credentials?.ClientEmail) With {
            .Scopes = {BigqueryService.Scope.Bigquery}
        }.FromPrivateKey(ds.Credentials?.PrivateKey)).ToGoogleCredential
        Dim client = BigQueryClient.Create(ds.ProjectId, googleCredential).WithDefaultLocation(ds.Region)
        Return client
    End Function


    Public Overrides Function ExecuteBulkCopy(reader As IDataReader, targetTable As Sql.IIdentifier, timeout As Integer, engine As EngineContext) As Long
        Dim log = engine.Logger
        Dim client = CreateClient(DirectCast(DataSource, DataSourceBigQuery))
        Dim schema = targetTable.Schema
        Dim table = targetTable.Name
        ' Names are taken in ordinal order, and each inserted row is keyed by them, so values
        ' reach the target table's columns by name rather than by position.
        Dim columnNames = Enumerable.Range(0, reader.FieldCount).Select(AddressOf reader.GetName).ToList()
        BuildSchema(reader, columnNames)
        Dim rows As New List(Of BigQueryInsertRow)
        Dim totalRows As Long = 0L
        While reader.Read()
            Dim row As New BigQueryInsertRow
            For i = 0 To columnNames.Count - 1
                ' Database nulls become Nothing, which the insert row sends as null; other values
                ' are passed exactly as the reader returns them.
                row(columnNames(i)) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
            Next
            rows.Add(row)
            totalRows += 1
            ' Flushes whenever the running count is a multiple of 100000 and clears the buffer, so
            ' at most one batch is held in memory; for example 250000 rows go as two batches of
            ' 100000 inside the loop and one of 50000 after it.
            If totalRows Mod 100000 = 0 Then
                client.InsertRows(schema, table, rows)
                rows.Clear()
                log?.WriteLine(String.Format(Literals.ParameterRowsProcessed, totalRows))
            End If
        End While
        ' The remainder is sent only if rows are left over, which is not the case when the count
        ' is zero or an exact multiple of 100000.
        If rows.Count > 0 Then client.InsertRows(schema, table, rows)
        log?.WriteLine(String.Format(Literals.ParameterRowsProcessed, totalRows))
        Return totalRows
    End Function

    Public Overrides Function ParamPlaceHolders(columnNames As IEnumerable(Of String)) As IEnumerable(Of String)
        Return columnNames.Select(Function(c) "@" & c)
    End Function

    ''' <summary>
    ''' Declares every reader column as a NULLABLE field typed from its .NET type through the
    ''' BigQuery dialect.
    ''' </summary>
    Private Shared Function BuildSchema(reader As IDataReader, columnNames As List(Of String)) As TableSchema
        Dim fields As New List(Of TableFieldSchema)()
        For i = 0 To columnNames.Count - 1
            Dim t As Type = reader.GetFieldType(i)
            fields.Add(New TableFieldSchema() With {
                .Name = columnNames(i),
                .Type = DotNetTypeToBigQuery(t),
                .Mode = "NULLABLE"
            })
        Next
        Return New TableSchema With {
            .Fields = fields
        }
    End Function

    Private Shared Function DotNetTypeToBigQuery(t As Type) As String
        Return t.DialectTypeName(SqlDialect.BigQuery)
    End Function

End Class
