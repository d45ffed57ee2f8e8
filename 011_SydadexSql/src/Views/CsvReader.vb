Imports System.Globalization
Imports System.IO

Namespace Global.Crono.Csv

    ''' <summary>
    ''' Whether tables already read are kept: memory keeps each file's table until the file changes.
    ''' </summary>
    Public Enum CacheMode
        none
        memory
    End Enum

    Public Interface IReadOptions
        ''' <summary>Field delimiter.</summary>
        Property Delimiter As String
        ''' <summary>Delimiter used for a file whose header holds the second delimiter and not the first.</summary>
        Property SecondDelimiter As String
        ''' <summary>A delimiter inside a quoted field is part of the field.</summary>
        Property SkipDelimitersInsideQuotes As Boolean
        Property CacheMode As CacheMode
    End Interface

    Public Class ReadOptions
        Implements IReadOptions
        Public Property Delimiter As String = "," Implements IReadOptions.Delimiter
        Public Property SecondDelimiter As String = ";" Implements IReadOptions.SecondDelimiter
        Public Property SkipDelimitersInsideQuotes As Boolean = True Implements IReadOptions.SkipDelimitersInsideQuotes
        Public Property CacheMode As CacheMode = CacheMode.none Implements IReadOptions.CacheMode
    End Class

    ''' <summary>
    ''' One CSV file read as text columns: the header gives the column names.
    ''' </summary>
    Public Class CsvTable
        Public ReadOnly Property Name As String
        Private ReadOnly Table As DataTable

        Friend Sub New(name As String, table As DataTable)
            Me.Name = name
            Me.Table = table
        End Sub

        ''' <summary>A copy of the rows, named after the file.</summary>
        Public Function ToDataTable() As DataTable
            Dim copy = Table.Copy
            copy.TableName = Name
            Return copy
        End Function
    End Class

    ''' <summary>
    ''' Reads CSV files (one, or every .csv file of a directory) with CsvHelper.
    ''' </summary>
    Public Class CsvReader

        Private Shared ReadOnly Cache As New Concurrent.ConcurrentDictionary(Of String, Tuple(Of Date, CsvTable))(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property Options As IReadOptions

        Public Sub New()
            Me.New(New ReadOptions)
        End Sub

        Public Sub New(options As IReadOptions)
            Me.Options = options
        End Sub

        ''' <summary>
        ''' The tables of a file, or of every .csv file in a directory (by name order).
        ''' </summary>
        Public Function Read(path As String) As IEnumerable(Of CsvTable)
            If Directory.Exists(path) Then
                Return Directory.GetFiles(path, "*.csv").OrderBy(Function(f) f).Select(Function(f) ReadFile(f)).ToList
            End If
            Return {ReadFile(path)}
        End Function

        Private Function ReadFile(file As String) As CsvTable
            Dim info As New FileInfo(file)
            If Options.CacheMode = CacheMode.memory Then
                Dim cached As Tuple(Of Date, CsvTable) = Nothing
                If Cache.TryGetValue(info.FullName, cached) AndAlso cached.Item1 = info.LastWriteTimeUtc Then Return cached.Item2
            End If
            Dim table = New CsvTable(IO.Path.GetFileNameWithoutExtension(file), Parse(IO.File.ReadAllText(file)))
            If Options.CacheMode = CacheMode.memory Then Cache(info.FullName) = Tuple.Create(info.LastWriteTimeUtc, table)
            Return table
        End Function

        ''' <summary>
        ''' The rows of CSV text, every value as text; an empty field is DBNull.
        ''' </summary>
        Public Function Parse(contents As String) As DataTable
            Dim header = contents.Split({vbLf}, 2, StringSplitOptions.None)(0)
            Dim delimiter = Options.Delimiter
            If Not header.Contains(delimiter) AndAlso Not String.IsNullOrEmpty(Options.SecondDelimiter) AndAlso header.Contains(Options.SecondDelimiter) Then
                delimiter = Options.SecondDelimiter
            End If
            Dim config As New CsvHelper.CsvReaderOptions With {
                .Separator = delimiter(0),
                .HasHeader = True,
                .Mode = If(Options.SkipDelimitersInsideQuotes, CsvHelper.CsvMode.Rfc4180, CsvHelper.CsvMode.NoEscape)
            }
            Dim table As New DataTable
            Using csv = CsvHelper.CsvReader.FromText(contents, config)
                csv.ReadHeader()
                For Each name In csv.Headers
                    table.Columns.Add(name, GetType(String))
                Next
                While csv.Read()
                    Dim row = table.NewRow
                    For i = 0 To table.Columns.Count - 1
                        Dim value = csv.GetString(i)
                        row(i) = If(String.IsNullOrEmpty(value), CObj(DBNull.Value), value)
                    Next
                    table.Rows.Add(row)
                End While
            End Using
            Return table
        End Function

    End Class

    ''' <summary>
    ''' CSV text or files as DataTables, read with the default options.
    ''' </summary>
    Public Module ImportExtensions

        ''' <summary>The rows of CSV text, as a table named after the first of names.</summary>
        Public Function CsvContentsAsTable(contents As String, names As String()) As DataTable
            Dim table = New CsvReader().Parse(contents)
            table.TableName = names?.FirstOrDefault
            Return table
        End Function

        ''' <summary>The rows of a CSV file, as a table named after the file.</summary>
        Public Function CsvFileAsTable(path As String) As DataTable
            Return New CsvReader().Read(path).Single.ToDataTable
        End Function

    End Module

End Namespace
