' Two views read Excel data through ClosedXML. ExcelCronoView checks that FileName and TableName
' are set, resolves the file through the engine context, verifies that it exists and reads the
' named table. ExcelRangeCronoView reads one range of one worksheet, with either the range's first
' row or the ColumnNames list as headers, and adds the location, sheet, range, row number and
' RowCode to each row. Its per-row copies share the original's cache of opened workbooks, keyed by
' full path, and the cached workbooks are disposed when Table fails.
Imports System.IO
Imports ClosedXML.Excel
Imports ValmeZo
Imports Sydadex.Sql

<Name("Crono$Excel")>
Public Class ExcelCronoView
    Inherits DataTableCronoView
    Implements EtlCronoView

    Public Shadows Const ViewName As String = "crono.excel"
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier
    Public Property FileName As String
    Public Property TableName As String

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        ' NullIfEmpty is applied first, so an empty name fails the same way as a missing one.
        If ExtensionesDeObject_Common.IsNull(Me.FileName.NullIfEmpty) Then
            Throw New NullReferenceException(NameOf(FileName))
        End If
        If ExtensionesDeObject_Common.IsNull(Me.TableName.NullIfEmpty) Then
            Throw New NullReferenceException(NameOf(TableName))
        End If

        Return Me.FileName _
            .ToFileLocation(context.EngineContext).GetAsFileInfo.
            VerifyExistence.
            ReadExcelTable(Me.TableName)
    End Function

End Class

<Name("Crono$ExcelRange")>
Public Class ExcelRangeCronoView
    Inherits DataTableWithDataPropertySydadexView
    Implements EtlCronoView

    Public Shadows Const ViewName As String = "crono.excelrange"
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier
    Public Property Location As String
    Public Property WorksheetName As String
    Public Property Range As String
    Public Property ColumnNames As String
    Public Property RowCode As String
    Private Const RowNumberName = "RowNumber"
    ''' <summary>
    ''' Set only by the per-row constructor, so that a copy can reach the original's workbook cache
    ''' through GetDictionary.
    ''' </summary>
    Private ReadOnly OriginalFunction As ExcelRangeCronoView
    Private DicWorkbooks As New StringDictionary(Of XLWorkbook)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds a copy for one parameter row: each setting comes from the row's column of the same
    ''' name, with the original's value passed as the fallback. The original is kept so that the
    ''' copy shares its workbook cache.
    ''' </summary>
    Public Sub New(original As ExcelRangeCronoView, row As DataRow)
        Me.OriginalFunction = original
        Me.Location = row.GetValueIfExistsColumn(NameOf(Location), original.Location)
        Me.WorksheetName = row.GetValueIfExistsColumn(NameOf(WorksheetName), original.WorksheetName)
        Me.Range = row.GetValueIfExistsColumn(NameOf(Range), original.Range)
        Me.ColumnNames = row.GetValueIfExistsColumn(NameOf(ColumnNames), original.ColumnNames)
        Me.RowCode = row.GetValueIfExistsColumn(NameOf(RowCode), original.RowCode)
        Me.ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), original.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), original.MaxDegreeOfParallelism)
    End Sub

    Public Overrides Function Table(context As TranspileContext) As DataTable

        ' Parallel execution is refused before any work, so the shared workbook dictionary is used
        ' from one thread only.
        If Me.ParallelExecution Then
            Throw New CronoException(String.Format(Language.Literals.TheViewParameterDoesNotSupportParallelExecution, ViewName))
        End If

        Try
            Return MyBase.Table(context)
        Catch ex As Exception
            ' On failure, every workbook opened so far in the shared dictionary is disposed, and
            ' then the exception is rethrown unchanged.
            For Each item In Me.GetDictionary().Values
                item.Dispose()
            Next
            Throw
        End Try

    End Function

    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
        If Me.Location Is Nothing Then
            Throw New NullReferenceException(NameOf(Location))
        End If
        Return Me.GetOwnTable(context.EngineContext)
    End Function

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetOwnTable(context As ISharedContext) As DataTable
        Dim dtColumnNames = Me.ColumnNames

        Dim file As FileInfo = Me.Location.ToFileLocation(context.Cast(Of EngineContext)).GetAsFileInfo
        file.VerifyExistence()
        Dim wb As XLWorkbook = GetOpenExcel(file)
        Dim objws As IXLWorksheet = wb.Worksheet(WorksheetName)
        If objws Is Nothing Then
            Throw New CronoException(String.Format(Language.Literals.SheetNotFoundColonParameter, Me.WorksheetName))
        End If
        Dim rngFrom As IXLRange = objws.Range(Range)
        Dim dt As DataTable = ExcelEmptyTable(rngFrom)
        ' Without ColumnNames, the first range row holds the headers, so data starts at row 2;
        ' with them, row 1 is data. For A1:C10 and no names, rows 2 to 10 are read, and RowNumber
        ' records 2 to 10, counted inside the range and not the sheet.
        Dim n2 = If(dtColumnNames Is Nothing, 2, 1)
        For currentRow = n2 To rngFrom.Rows().Count
            Dim dr As DataRow = dt.NewRow()
            ' A row is added only if at least one cell returns a value, so fully blank rows in the
            ' range are dropped.
            Dim bFill As Boolean = False
            For column = 1 To rngFrom.Columns().Count
                Dim cellvalue = rngFrom.Cell(currentRow, column).CellValue()
                If cellvalue IsNot Nothing Then
                    bFill = True
                    ' Cells go in by position, filling the header columns that ExcelEmptyTable
                    ' placed first.
                    dr(column - 1) = cellvalue
                End If
            Next
            If bFill Then
                dr("Location") = Me.Location
                dr("WorksheetName") = Me.WorksheetName
                dr("Range") = Me.Range
                dr("RowCode") = RowCode
                dr(RowNumberName) = currentRow
                dt.Rows.Add(dr)
            End If
        Next
        Return dt
    End Function

    Public Function ExcelEmptyTable(xlRange As IXLRange) As DataTable
        Dim dt = New DataTable
        Dim lstColumns As New List(Of String)
        ' Headers come from the text of each cell in the range's first row, or from ColumnNames
        ' split on semicolons. That split must match the range width: A;B;C fits a three-column
        ' range, while A;B throws. Header columns hold Object values and come before the five
        ' fixed columns.
        If Me.ColumnNames Is Nothing Then
            lstColumns.AddRange(xlRange.ColumnCount().Range(1).Select(Function(column) xlRange.Cell(1, column).Value.ToString()))
        Else
            lstColumns.AddRange(Me.ColumnNames.Split(";"))
            If lstColumns.Count <> xlRange.ColumnCount() Then
                Throw New CronoException(String.Format(Language.Literals.IncorrectNumberOfColumnsParameterWereExpected, xlRange.ColumnCount()))
            End If
        End If
        lstColumns.ForEach(Function(name) dt.AddColumn(Of Object)(name))
        dt.AddColumn(Of String)("Location")
        dt.AddColumn(Of String)("WorksheetName")
        dt.AddColumn(Of String)("Range")
        dt.AddColumn(Of Integer)(RowNumberName)
        dt.AddColumn(Of String)("RowCode")

        Return dt
    End Function

    Public Function GetOpenExcel(file As FileInfo) As XLWorkbook
        Dim fullname As String = file.FullName
        Dim Dictionary As StringDictionary(Of XLWorkbook) = Me.GetDictionary()
        ' Each file is opened once per shared dictionary, keyed by full path, and later calls for
        ' the same file reuse that workbook.
        If Not Dictionary.ContainsKey(fullname) Then
            Dim objExcel As New XLWorkbook(fullname)
            Dictionary.Add(fullname, objExcel)
        End If
        Return Dictionary(fullname)
    End Function

    Public Function GetDictionary() As StringDictionary(Of XLWorkbook)
        ' Copies use the original's dictionary, and an instance with no original uses its own.
        Return (Me.OriginalFunction?.DicWorkbooks).IfIsNull(Me.DicWorkbooks)
    End Function

End Class
