' Sheet helpers for making one sheet the visible one and for collecting the business items a sheet
' uses.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeSheet

    <Extension> Public Sub SetSelected(sheet As Sheet)
        ' Every sibling's EsVisible is set, true only for this sheet. A sheet with no Report
        ' changes nothing.
        If sheet.Report IsNot Nothing Then sheet.Report.Sheets.EmptyIfNull.ForEach(Sub(s) s.EsVisible = sheet Is s)
    End Sub

    <Extension> Function UsedBusinessItems(sheet As Sheet) As IEnumerable(Of IBusinessItem)

        Dim bizs As IEnumerable(Of IBusinessItem) = New IBusinessItem() {}
        ' Predicates are considered only when the sheet is attached to a report.
        If sheet.Report IsNot Nothing Then bizs = bizs.Concat(sheet.Report.PredicatesThatAffects(sheet).SelectMany(Function(p) p.SubBusinessItems))
        Return bizs.Concat(sheet.Paneles.SelectMany(Function(panel) panel.UsedBusinessItems))

    End Function

End Module
