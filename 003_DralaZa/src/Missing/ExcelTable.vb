Imports ClosedXML.Excel
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>A table of a workbook to load, and the name of the table it goes to (its own name when none is given).</summary>
Public Class ExcelTable
    Public Property Name As String
    Public Property TargetTableName As String

    Public ReadOnly Property ActualTargetTableName As String
        Get
            Return If(String.IsNullOrEmpty(TargetTableName), Name, TargetTableName)
        End Get
    End Property
End Class

''' <summary>ClosedXML helpers the workbook code calls.</summary>
Public Module ExtensionesDeExcelWorkbook

    ''' <summary>One worksheet and table per DataTable of the set.</summary>
    <Runtime.CompilerServices.Extension>
    Public Sub SaveAsExcelWorkbook(ds As DataSet, file As IO.FileInfo)
        Using wb = ds.ToExcelWorkbook
            wb.SaveAs(file.FullName)
        End Using
    End Sub

    ''' <summary>The table of that name in any worksheet (case ignored), or Nothing.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function GetTableByName(wb As XLWorkbook, name As String) As IXLTable
        Return wb.Worksheets.SelectMany(Function(ws) ws.Tables).FirstOrDefault(Function(t) String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CreateTableNamed(range As IXLRange, name As String) As IXLTable
        Return range.CreateTable(name)
    End Function

    ''' <summary>The rows of the DataTable become the table's data rows (its header is kept).</summary>
    <Runtime.CompilerServices.Extension>
    Public Sub PasteData(table As IXLTable, dt As DataTable)
        table.ReplaceData(dt, True)
    End Sub

    ''' <summary>A new worksheet (named after the DataTable) holding it as a table.</summary>
    <Runtime.CompilerServices.Extension>
    Public Sub PasteData(wb As XLWorkbook, dt As DataTable)
        Dim name = If(String.IsNullOrEmpty(dt.TableName), "Data", dt.TableName)
        wb.AddWorksheet(name).FirstCell.InsertTable(dt, name, True)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub AdjustColumnWidth(table As IXLTable)
        table.Worksheet.Columns(table.RangeAddress.FirstAddress.ColumnNumber, table.RangeAddress.LastAddress.ColumnNumber).AdjustToContents()
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function ToBase64(wb As XLWorkbook) As String
        Using stream As New IO.MemoryStream
            wb.SaveAs(stream)
            Return Convert.ToBase64String(stream.ToArray)
        End Using
    End Function

End Module
