' Builds a summary of a dashboard: the base class fills in catalog details, and this constructor
' adds counts of Report-typed reports, their sheets, panels and panel columns, plus the report
' definition's location and the dashboard Guid.
Imports ValmeZo
Imports Sydadex.Sql

Public Class AnalysisDocumentInfo
    Inherits DocumentInfo

    Public Property Guid As String
    Public Property ReportsCount As Integer?
    Public Property SheetsCount As Integer?
    Public Property PanelsCount As Integer?
    Public Property ColumnsCount As Integer?
    Public Property DocumentLocation As String

    Sub New(dashboard As Common.Dashboard)
        MyBase.New(dashboard.CatalogDefinition, dashboard.Catalogo)
        Dim rpts = dashboard.AllReportsBase.OfType(Of Report).ToList
        ReportsCount = rpts.EmptyIfNull.Count
        SheetsCount = rpts.Sum(Function(r) r.Sheets.EmptyIfNull.Count)
        PanelsCount = dashboard.AllPanels.Count
        ' A panel whose Consulta or Columns is Nothing yields Nothing from the ?. chain, which
        ' IfIsNull(0) counts as zero.
        ColumnsCount = dashboard.AllPanels.Sum(Function(p) (p.Consulta?.Columns?.Count).IfIsNull(0))
        DocumentLocation = dashboard.ReportDefinition?.Localizator
        Guid = dashboard.Guid
    End Sub

End Class
