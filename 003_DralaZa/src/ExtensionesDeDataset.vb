' Exports a DataSet to a new ClosedXML workbook, with one worksheet and one styled Excel table per
' DataTable, both named after the table.
Imports ValmeZo
Imports System.Data
Imports ClosedXML.Excel
Imports Sydadex.Sql

Public Module ExtensionesDeDataset
	<Runtime.CompilerServices.Extension>
	Public Function ToExcelWorkbook(ds As DataSet) As XLWorkbook
		Dim wb = New XLWorkbook
		For Each dt In ds.DataTables
			ToExcelTable(dt, wb)
		Next
		Return wb
	End Function

	Private Function ToExcelTable(dt As DataTable, wb As XLWorkbook) As IXLTable
		' A table without columns gets no worksheet.
		If dt Is Nothing Or dt.Columns.Count = 0 Then Return Nothing
		Dim ws = wb.AddWorksheet(dt.TableName)
		Dim cell0 = ws.Cell(1, 1)
		Dim current As IXLCell = cell0
		' Headers are written across row 1, so three columns give a table range of A1:C1 before
		' PasteData fills the rows below.
		For i = 0 To dt.Columns.Count - 1
			current.WorksheetColumn.InsertColumnsAfter(1)
			If i > 0 Then
				current = current.CellRight
			End If
			current.Value = dt.DataColumns.ElementAt(i).ColumnName
		Next
		Dim xltable = ws.Range(cell0.Address, current.Address).CreateTableNamed(dt.TableName)
		xltable.PasteData(dt)
		xltable.Theme = XLTableTheme.TableStyleMedium3
		xltable.ShowTotalsRow = False
		xltable.AdjustColumnWidth
		Return xltable
	End Function

End Module
