' Refreshes an Excel workbook in place. For each query recorded in the workbook's
' ExcelDocumentInfo, it clears the matching table's data rows, refills them and reapplies the
' format, then stamps the update time and saves over the same file.
Imports ClosedXML.Excel
Imports ValmeZo
Imports System.IO
Imports Sydadex.Sql

Public Class UpdateExcelAction
	Inherits ExcelActionBase
	Implements IUpdateExcelAction

	Public Property File As FileInfo Implements IUpdateExcelAction.EntryFile

	Public Overrides Sub Invoke(engine As EngineContext)
		UpdateWorkbook(engine)
	End Sub

	Private Sub UpdateWorkbook(engine As EngineContext)
		Using wb As New XLWorkbook(File.FullName)
			Dim motherboard As New ExcelDocumentInfo(wb)
			Dim source = motherboard.Source
			For Each t In source.AllQueries().EmptyIfNull
				' Table lookup is case-insensitive, and a query whose table cannot be found is
				' skipped.
				Dim c = CoreModule.Try(Function() wb.Table(t.Name, StringComparison.OrdinalIgnoreCase), Nothing)
				If c Is Nothing Then
					Continue For
				End If
				c.FirstCell()
				c.DataRange.Delete(XLShiftDeletedCells.ShiftCellsUp)
				Dim query = t.Query
				Dim dt = t.Table(motherboard.Catalog)
				SetData(c, query, dt)
				SetTableFormat(c, query)
			Next
			motherboard.UpdateTime = DateTime.Now
			motherboard.WriteInto(wb)
			wb.SaveAs(File.FullName)
		End Using
	End Sub

	Protected Overrides Function MailAttachments() As IEnumerable(Of FileInfo)
		Return {File}
	End Function

End Class
