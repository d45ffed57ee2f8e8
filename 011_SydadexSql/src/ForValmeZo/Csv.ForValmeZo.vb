Imports System.Runtime.CompilerServices

Public Module ExtensionesDeCsvForValmeZo

    ''' <summary>
    ''' The rows of CSV text as a table, every value as text (Crono.Csv.CsvReader). Without a header the
    ''' first line is data and the columns are named Column1, Column2...; delimiter Nothing lets the reader
    ''' choose between "," and ";".
    ''' </summary>
    <Extension> Public Function CsvToDataTable(csv As String, Optional hasHeader As Boolean = True, Optional delimiter As String = Nothing) As DataTable
        Dim options As New Crono.Csv.ReadOptions
        If Not String.IsNullOrEmpty(delimiter) Then options.Delimiter = delimiter
        If hasHeader Then Return New Crono.Csv.CsvReader(options).Parse(csv)
        Dim firstLine = csv.Split({vbLf}, 2, StringSplitOptions.None)(0)
        Dim header = New Crono.Csv.CsvReader(options).Parse(firstLine & vbLf)
        Dim names = Enumerable.Range(1, header.Columns.Count).Select(Function(i) $"Column{i}")
        Dim used = If(Not firstLine.Contains(options.Delimiter) AndAlso Not String.IsNullOrEmpty(options.SecondDelimiter) AndAlso firstLine.Contains(options.SecondDelimiter), options.SecondDelimiter, options.Delimiter)
        Return New Crono.Csv.CsvReader(options).Parse(String.Join(used, names) & vbLf & csv)
    End Function

End Module

Public Module ExtensionesDeYamlHeaderForValmeZo

    ''' <summary>
    ''' The YAML header of a text: the lines between a first "---" line (blank lines before it skipped)
    ''' and the next "---" line (the part RemoveYamlHeader takes out); Nothing without one or when it is empty.
    ''' </summary>
    <Extension> Public Function YamlHeader(text As String) As String
        If text Is Nothing Then Return Nothing
        Dim l = text.Lineas
        Dim i = 0
        Do While i < l.Count AndAlso l(i).Trim.Length = 0
            i += 1
        Loop
        If i >= l.Count OrElse l(i).Trim <> "---" Then Return Nothing
        Dim header As New Text.StringBuilder
        Dim j = i + 1
        Do While j < l.Count AndAlso l(j).Trim <> "---"
            header.AppendLine(l(j))
            j += 1
        Loop
        Return If(header.Length > 0, header.ToString, Nothing)
    End Function

End Module
