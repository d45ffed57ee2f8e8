' Stand-in (stubs/Google): not the Google BigQuery client library. BigQueryClient keeps each project in a
' local DuckDB database (one file per project, in the folder the BIGQUERY_STANDIN_DIRECTORY setting names,
' else the temp folder; datasets are schemas) and hands its SQL to DuckDB. Only the members the program calls.
Imports System.Text.RegularExpressions
Imports DuckDB.NET.Data
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Bigquery.v2.Data

Namespace Google.Apis.Bigquery.v2

    Public Class BigqueryService
        Public Class Scope
            Public Const Bigquery As String = "https://www.googleapis.com/auth/bigquery"
        End Class
    End Class

End Namespace

Namespace Google.Apis.Bigquery.v2.Data

    Public Class TableSchema
        Public Property Fields As IList(Of TableFieldSchema)
    End Class

    Public Class TableFieldSchema
        Public Property Name As String
        Public Property Type As String
        Public Property Mode As String
    End Class

End Namespace

Namespace Google.Cloud.BigQuery.V2

    ''' <summary>One row to insert: column name to value.</summary>
    Public Class BigQueryInsertRow
        Implements IEnumerable(Of KeyValuePair(Of String, Object))

        Private ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(name As String) As Object
            Get
                Return Values(name)
            End Get
            Set(value As Object)
                Values(name) = value
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, Object)) Implements IEnumerable(Of KeyValuePair(Of String, Object)).GetEnumerator
            Return Values.GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BigQueryParameter
        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class BigQueryRow
        Private ReadOnly RawValues As Object()
        Public ReadOnly Property Schema As TableSchema

        Friend Sub New(schema As TableSchema, values As Object())
            Me.Schema = schema
            Me.RawValues = values
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return RawValues(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                For i = 0 To Schema.Fields.Count - 1
                    If String.Equals(Schema.Fields(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return RawValues(i)
                Next
                Throw New KeyNotFoundException(name)
            End Get
        End Property
    End Class

    Public Class BigQueryResults
        Implements IEnumerable(Of BigQueryRow)

        Private ReadOnly Rows As List(Of BigQueryRow)
        Public ReadOnly Property Schema As TableSchema
        Public ReadOnly Property NumDmlAffectedRows As Long?

        Friend Sub New(schema As TableSchema, rows As List(Of BigQueryRow), affected As Long?)
            Me.Schema = schema
            Me.Rows = rows
            Me.NumDmlAffectedRows = affected
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of BigQueryRow) Implements IEnumerable(Of BigQueryRow).GetEnumerator
            Return Rows.GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BigQueryClient

        Public ReadOnly Property ProjectId As String
        Public ReadOnly Property DefaultLocation As String
        Private ReadOnly DatabaseFile As String

        Private Sub New(projectId As String, location As String)
            Me.ProjectId = projectId
            Me.DefaultLocation = location
            Dim dir = Environment.GetEnvironmentVariable("BIGQUERY_STANDIN_DIRECTORY")
            If String.IsNullOrEmpty(dir) Then dir = IO.Path.Combine(IO.Path.GetTempPath(), "bigquery-standin")
            IO.Directory.CreateDirectory(dir)
            ' The file name is the project id, so DuckDB's catalog name is the project: project.dataset.table works.
            DatabaseFile = IO.Path.Combine(dir, projectId & ".duckdb")
        End Sub

        ''' <summary>
        ''' The credential is ignored and no sign-in happens; the Google client signs in with it, or
        ''' with the application default credentials when it is Nothing.
        ''' </summary>
        Public Shared Function Create(projectId As String, Optional credential As GoogleCredential = Nothing) As BigQueryClient
            If String.IsNullOrEmpty(projectId) Then Throw New ArgumentNullException(NameOf(projectId))
            Return New BigQueryClient(projectId, Nothing)
        End Function

        ''' <summary>
        ''' The location is kept in DefaultLocation but nothing here reads it, while the Google
        ''' client runs its jobs in that location.
        ''' </summary>
        Public Function WithDefaultLocation(location As String) As BigQueryClient
            Return New BigQueryClient(ProjectId, location)
        End Function

        Private Function Open() As DuckDBConnection
            Dim cnn As New DuckDBConnection($"Data Source={DatabaseFile}")
            cnn.Open()
            Return cnn
        End Function

        ''' <summary>GoogleSQL quotes names with backticks (`dataset.table`); DuckDB with double quotes, one per part.</summary>
        Private Shared Function ToDuckDbSql(sql As String) As String
            ' The Google client sends the SQL unchanged. Here each backticked name is split at its
            ' dots and each part is double-quoted, with inner double quotes doubled:
            ' `proj.sales.orders` becomes "proj"."sales"."orders".
            Return Regex.Replace(sql, "`([^`]*)`", Function(m) String.Join(".", m.Groups(1).Value.Split("."c).Select(Function(p) """" & p.Replace("""", """""") & """")))
        End Function

        Public Function ExecuteQuery(sql As String, parameters As IEnumerable(Of BigQueryParameter)) As BigQueryResults
            Using cnn = Open(), cmd = cnn.CreateCommand
                Dim text = ToDuckDbSql(sql)
                For Each p In If(parameters, {})
                    ' Named parameters are @name in GoogleSQL and $name in DuckDB.
                    text = Regex.Replace(text, "@" & Regex.Escape(p.Name) & "\b", "$" & p.Name)
                    cmd.Parameters.Add(New DuckDBParameter(p.Name, If(p.Value, DBNull.Value)))
                Next
                cmd.CommandText = text
                Using reader = cmd.ExecuteReader
                    ' Field types are DuckDB type names such as VARCHAR or BIGINT, and every mode
                    ' is NULLABLE; BigQuery schemas give BigQuery types and REQUIRED or REPEATED
                    ' modes where they apply.
                    Dim schema As New TableSchema With {.Fields = Enumerable.Range(0, reader.FieldCount).Select(Function(i) New TableFieldSchema With {
                        .Name = reader.GetName(i), .Type = reader.GetDataTypeName(i), .Mode = "NULLABLE"}).ToList}
                    Dim rows As New List(Of BigQueryRow)
                    While reader.Read
                        Dim values(reader.FieldCount - 1) As Object
                        For i = 0 To reader.FieldCount - 1
                            values(i) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
                        Next
                        rows.Add(New BigQueryRow(schema, values))
                    End While
                    Dim affected As Long? = If(reader.FieldCount = 0, reader.RecordsAffected, Nothing)
                    Return New BigQueryResults(schema, rows, affected)
                End Using
            End Using
        End Function

        ''' <summary>Streams rows into an existing table of the dataset.</summary>
        Public Sub InsertRows(datasetId As String, tableId As String, rows As IEnumerable(Of BigQueryInsertRow))
            ' All rows go into one DuckDB transaction, so one failing row leaves none inserted,
            ' while a BigQuery streaming insert can accept some rows and report errors for others.
            Using cnn = Open(), tx = cnn.BeginTransaction
                For Each row In rows
                    Dim cols = row.ToList
                    Using cmd = cnn.CreateCommand
                        cmd.Transaction = tx
                        cmd.CommandText = $"INSERT INTO {Quote(datasetId)}.{Quote(tableId)} ({String.Join(", ", cols.Select(Function(c) Quote(c.Key)))}) " &
                                          $"VALUES ({String.Join(", ", cols.Select(Function(c, i) "$p" & i))})"
                        For i = 0 To cols.Count - 1
                            cmd.Parameters.Add(New DuckDBParameter("p" & i, If(cols(i).Value, DBNull.Value)))
                        Next
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                tx.Commit()
            End Using
        End Sub

        Private Shared Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

    End Class

End Namespace
