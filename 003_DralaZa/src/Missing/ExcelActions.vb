Imports System.IO
Imports ClosedXML.Excel
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Base of the actions that write query results into workbook tables (ClosedXML): the data of a
''' table and its format (totals row of the measures, column widths).
''' </summary>
Public MustInherit Class ExcelActionBase
    Inherits EngineAction

    ''' <summary>
    ''' The rows of the result replace the table's data: the query's visible columns, in its order,
    ''' when the result has them; else every column of the result.
    ''' </summary>
    Protected Sub SetData(table As IXLTable, query As Query, dt As DataTable)
        Logger.WriteLine(Language.Literals.SetData)
        Dim names = VisibleColumns(query, dt)
        Dim data = If(names.Length = 0, dt, dt.DefaultView.ToTable(False, names))
        table.ReplaceData(data, True)
    End Sub

    ''' <summary>
    ''' A totals row with the aggregation of each measure of the query (when any has one), and the
    ''' column widths fitted to the contents.
    ''' </summary>
    Protected Sub SetTableFormat(table As IXLTable, query As Query)
        Logger.WriteLine(Language.Literals.SetTableFormat)
        Dim fields = table.Fields.Select(Function(f) f.Name).ToList
        Dim totals = query?.Columns.Where(Function(c) c.IsMeasure AndAlso fields.Contains(c.Alias, StringComparer.OrdinalIgnoreCase)).
            Select(Function(c) New With {c.Alias, .Total = c.ActualAggregationFunction.ToExcelAggregationFunction}).
            Where(Function(c) c.Total <> XLTotalsRowFunction.None).ToList
        If totals IsNot Nothing AndAlso totals.Count > 0 Then
            table.ShowTotalsRow = True
            For Each total In totals
                table.Field(fields.First(Function(f) f.EsEquivalente(total.Alias))).TotalsRowFunction = total.Total
            Next
        End If
        table.AdjustColumnWidth()
    End Sub

    Private Shared Function VisibleColumns(query As Query, dt As DataTable) As String()
        If query?.Columns Is Nothing Then Return {}
        Return query.Columns.Where(Function(c) c.Visible AndAlso c.Alias IsNot Nothing AndAlso dt.Columns.Contains(c.Alias)).
            Select(Function(c) dt.Columns(c.Alias).ColumnName).Distinct.ToArray
    End Function
End Class

''' <summary>
''' Exports a dashboard to Excel: one workbook per report in OutputDirectory (named after the report),
''' one worksheet and table per panel with a query, holding the query's result on the dashboard's
''' catalog. CreatedFiles lists the workbooks made.
''' </summary>
Public Class CreateExcelAction
    Inherits ExcelActionBase

    Public Property Document As Dashboard
    Public Property OutputDirectory As DirectoryInfo
    Public ReadOnly Property CreatedFiles As New List(Of FileInfo)

    Public Overrides Sub Invoke(engine As EngineContext)
        OutputDirectory.CreateIfNotExists()
        For Each report In Document.ActualReports
            Dim panels = report.Panels.Where(Function(p) p.Consulta IsNot Nothing).ToList
            If panels.Count = 0 Then Continue For
            Using wb As New XLWorkbook
                For Each panel In panels
                    Dim query = panel.Consulta
                    Dim dt = (New ExportQuery With {.Query = query}).Table(Document.Catalogo)
                    Dim ws = wb.AddWorksheet(UniqueName(wb.Worksheets.Select(Function(w) w.Name), If(panel.Name, dt.TableName), 31))
                    Dim table = ws.FirstCell.InsertTable(dt.Clone, UniqueName(wb.Worksheets.SelectMany(Function(w) w.Tables).Select(Function(t) t.Name), "Table" & wb.Worksheets.Count, 255), True)
                    SetData(table, query, dt)
                    SetTableFormat(table, query)
                Next
                Dim name = String.Concat(If(report.Name, If(Document.Name, "Excel")).Select(Function(c) If(Path.GetInvalidFileNameChars.Contains(c), "_"c, c)))
                Dim file = OutputDirectory.Combine(UniqueName(CreatedFiles.Select(Function(f) Path.GetFileNameWithoutExtension(f.Name)), name, 200) & ".xlsx")
                wb.SaveAs(file.FullName)
                CreatedFiles.Add(file)
            End Using
        Next
    End Sub

    ''' <summary>The name cut to maxLength (no characters Excel forbids in sheet names), with a number when it is taken.</summary>
    Private Shared Function UniqueName(taken As IEnumerable(Of String), name As String, maxLength As Integer) As String
        Dim clean = String.Concat(If(String.IsNullOrWhiteSpace(name), "Data", name).Select(Function(c) If("[]:*?/\".Contains(c), "_"c, c)))
        Dim used = taken.ToList
        Dim result = clean.Left(maxLength)
        Dim i = 1
        While used.Any(Function(u) u.EsEquivalente(result))
            i += 1
            result = clean.Left(maxLength - i.ToString.Length - 1) & "_" & i
        End While
        Return result
    End Function
End Class
