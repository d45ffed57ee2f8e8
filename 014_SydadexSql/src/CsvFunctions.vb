Imports System.IO
Imports Crono.Csv

''' <summary>Contains a set of functions related to csv manipulation. Read, write, parse.</summary>
Public Module CsvFunctions

    ''' <summary>Returns a list of datatables representing the data contained in
    ''' the csv files in a given directory.
    ''' </summary>
    ''' <param name="path">Directory containing .csv files.</param>
    ''' <returns>Read csv files.</returns>
    <CronoFunction("Loads directory contents as collection of DataTables", sqlName:="LOAD_CSV_DIRECTORY")>
    Public Function LoadCsvDirectory(path As String) As List(Of DataTable)
        Dim reader As New CsvReader
        Dim dralaZaTables = reader.Read(path)
        ' Converts every table the reader returns, in the order it returns them.
        Dim dataTables = dralaZaTables.Select(Function(p) p.ToDataTable()).ToList
        Return dataTables
    End Function

    ''' <summary>Parses a string as CSV table contents using the default CsvReader configuration.</summary>
    ''' <param name="tableContents">String to parse.</param>
    ''' <returns>The DataTable that is equivalent to the string contents.</returns>
    <CronoFunction("Contents of a csv file as DataTable.", sqlName:="CSV")>
    Public Function ContentsAsTable(tableName As String, tableContents As String) As DataTable
        ' The error message states that the name is needed to bind the table at run time; a blank
        ' or whitespace name throws.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentException("El nombre de la tabla es requerido para hacer un binding en tiempo de ejecución.")
        End If
        ' The single name is passed as a one-element array.
        Return ImportExtensions.CsvContentsAsTable(tableContents, {tableName})
    End Function

    <CronoFunction("Reads the Contents of a csv file as DataTable.", sqlName:="CSV_Fichero")>
    Public Function FileAsTable(path As String) As DataTable
        ' Reads with the ImportExtensions defaults; unlike CSV, no table name is passed.
        Return ImportExtensions.CsvFileAsTable(path)
    End Function

End Module
