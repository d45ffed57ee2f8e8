Imports System.IO
Imports System.Text
Imports System.Xml.Linq
Imports ClosedXML.Excel
Imports ValmeZo
Imports Sydadex.Sql

' ValmeZo declares EXCEL DISPLAY too (its ChatQueryContent asks TypeOf obj Is ValmeZo.ExcelDisplay, and
' ValmeZo has no ClosedXML for the workbook link). This one inherits it, Name included, and its
' High priority makes an EXCEL DISPLAY (...) literal read into this class when DralaZa is loaded.
<SDL("EXCEL DISPLAY")>
<SerializationPriority(SerializationPriorities.High)>
Public Class ExcelDisplay
    Inherits ValmeZo.ExcelDisplay

    Public Overrides Function GetContent() As XElement
        Dim div As New XElement("div")
        Dim link As XElement = div.AddElement(New XElement("a", New XElement("i",
                                                      New XAttribute("class", "mdi mdi-file-excel"),
                                                      "")))
        Dim mimeType As String = "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
        ' The workbook is rebuilt by Base64 on every call and carried inside the link itself
        ' as a data URL.
        Dim dataUrl As String = $"data:{mimeType};base64,{Base64}".NoTranslate
        ' Name is cut at its first dot before ".xlsx" is added: "q1.report.xlsx" becomes
        ' "q1.xlsx", and "report" becomes "report.xlsx".
        Dim filename As String = Name.Split(".").First & ".xlsx"
        link.AddAttribute("href", dataUrl)
        link.AddAttribute("download", filename)
        link.AddText(filename)
        Dim sb As New StringBuilder
        sb.AppendLine()
        ' The counts come from the same DataTable that Base64 pastes, so the summary matches
        ' the file.
        sb.AppendLine(String.Format(Language.Literals.IHavePreparedAnExcelWithParameterRowsAndParameterColumnsColon, Me.DataTable.DataRows.Count, Me.DataTable.DataColumns.Count))
        sb.AppendLine()
        For Each column As DataColumn In Me.DataTable.DataColumns
            sb.AppendLine($"- {column.ColumnName}")
        Next
        div.AddElement(New XElement("pre")).AddText(sb.ToString)
        Return div
    End Function
    Public Function Base64() As String
        ' The Using block disposes the workbook only after its base64 string has been built.
        Using workbook As New XLWorkbook
            workbook.PasteData(Me.DataTable)
            Dim result As String = workbook.ToBase64()
            Return result
        End Using
    End Function
End Class
