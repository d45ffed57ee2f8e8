' Reads a cell range from one worksheet of an Excel workbook into a table, tagging each non-empty
' row with its location, sheet, range, row code and row number. When Data is set, the table comes
' from ConcatenateTables instead. The row constructor then builds copies, taking each setting from
' a same-named row column if present and from the original otherwise. Opened workbooks are cached
' by full path in a dictionary that copies share with their original. If reading fails, every
' cached workbook is disposed before the exception is rethrown.
Imports System.IO
Imports ClosedXML.Excel
Imports ValmeZo
Imports Sydadex.Sql

<Name("Sydadex$ExcelRange")>
Public Class ExcelRangeSydadexView
    Inherits DataTableCronoView
    Implements IHasDataProperty
    Public Property Location As String
    Public Property WorksheetName As String
    Public Property Range As String
    Public Property ColumnNames As String
    Public Property RowCode As String
    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    ''' <summary>
    ''' Name of the extra column holding the row's index within the range.
    ''' </summary>
    Const RowNumberName As String = "RowNumber"
    Public Sub New()
    End Sub
    Public Sub New(original As ExcelRangeSydadexView, row As DataRow)
        OriginalFunction = original
        Location = row.GetValueIfExistsColumn("Location", original.Location)
        WorksheetName = row.GetValueIfExistsColumn("WorksheetName", original.WorksheetName)
        Range = row.GetValueIfExistsColumn("Range", original.Range)
        ColumnNames = row.GetValueIfExistsColumn("ColumnNames", original.ColumnNames)
        RowCode = row.GetValueIfExistsColumn("RowCode", original.RowCode)
    End Sub
    ''' <summary>
    ''' Set only by the row constructor, and used by GetDictionary to reach the original's workbook
    ''' cache.
    ''' </summary>
    Private ReadOnly OriginalFunction As ExcelRangeSydadexView
    Public Overrides Function Table(context As ISharedContext) As DataTable
        Try
            Return GetTable(context)
        Catch ex As Exception
            ' Disposal goes through GetDictionary, so a failing copy also disposes the workbooks
            ' held by its original.
            For Each wb In GetDictionary.Values
                wb.Dispose()
            Next
            Throw
        End Try
    End Function
    Public Function GetTable(context As ISharedContext) As DataTable
        If Me.Data IsNot Nothing Then
            Return Me.ConcatenateTables(context)
        End If
        ' Location is required only when no Data query supplies the rows.
        If Location.NullIfEmpty Is Nothing Then Throw New NullReferenceException("Location")
        Return GetOwnTable(context)
    End Function
    Public Function GetOwnTable(context As ISharedContext) As DataTable
        Dim file As FileInfo = Location.Replace(context).ToFileLocation.GetAsFileInfo
        file.VerifyExistence()
        Dim sheet As IXLWorksheet = GetOpenExcel(file).Worksheet(WorksheetName)
        If sheet Is Nothing Then
            Throw New SydadexException(String.Format(Language.Literals.SheetNotFoundColonParameter, WorksheetName))
        End If
        Dim sheetRange = sheet.Range(Me.Range)
        Dim result As DataTable = Me.EmptyTable(sheetRange)
        ' Without ColumnNames, the first range row holds headers and data starts at row 2, so a
        ' 10-row range yields at most 9 rows. With ColumnNames, every row is data.
        Dim inicio = If(ColumnNames Is Nothing, 2, 1)
        For row As Integer = inicio To sheetRange.Rows.Count
            Dim rowValues As DataRow = result.NewRow
            Dim hasValues As Boolean = False
            For column As Integer = 1 To sheetRange.Columns.Count
                ' Cell indexes are 1-based and relative to the range, so range column c fills
                ' table column c-1.
                Dim value As Object = sheetRange.Cell(row, column).CellValue
                If value IsNot Nothing Then
                    hasValues = True
                    rowValues(column - 1) = value
                End If
            Next
            ' A row whose cells are all empty is skipped, so blank lines inside the range add
            ' nothing.
            If hasValues Then
                rowValues("Location") = Location
                rowValues("WorksheetName") = WorksheetName
                rowValues("Range") = Me.Range
                rowValues("RowCode") = RowCode
                rowValues(RowNumberName) = row
                result.Rows.Add(rowValues)
            End If
        Next
        Return result
    End Function
    Private Function EmptyTable(cellRange As IXLRange) As DataTable
        Dim result As New DataTable
        Dim columns As New List(Of String)
        If Me.ColumnNames IsNot Nothing Then
            columns.AddRange(Me.ColumnNames.Split(";"))
            ' The semicolon-split names must match the range width exactly, e.g. "A;B;C" for a
            ' three-column range, or an exception is thrown.
            If columns.Count <> cellRange.ColumnCount Then
                Throw New SydadexException(String.Format(Language.Literals.IncorrectNumberOfColumnsParameterWereExpected, cellRange.ColumnCount))
            End If
        Else
            ' Header names come from the first range row, with each cell value converted to text.
            columns.AddRange(cellRange.ColumnCount.Range(1).Select(Function(column) cellRange.Cell(1, column).Value.ToString))
        End If
        columns.ForEach(Function(name)
                            Return result.AddColumn(Of Object)(name)
                        End Function)
        result.AddColumn(Of String)("Location")
        result.AddColumn(Of String)("WorksheetName")
        result.AddColumn(Of String)("Range")
        result.AddColumn(Of Integer)(RowNumberName)
        result.AddColumn(Of String)("RowCode")
        Return result
    End Function
    Private DicWorkbooks As New StringDictionary(Of XLWorkbook)
    Public Function GetOpenExcel(file As FileInfo) As XLWorkbook
        Dim key As String = file.FullName
        Dim dic = Me.GetDictionary
        If Not dic.ContainsKey(key) Then
            Dim workbook As New XLWorkbook(key)
            dic.Add(key, workbook)
        End If
        Return dic(key)
    End Function
    Public Function GetDictionary() As StringDictionary(Of XLWorkbook)
        ' A copy uses its original's cache, and a view without an original uses its own.
        Return (OriginalFunction?.DicWorkbooks).IfIsNull(DicWorkbooks)
    End Function
End Class
