Imports Sydadex.Sql

''' <summary>
''' A report or a folder of reports inside a dashboard (ReportBase).
''' </summary>
Public Interface IReportBase
    Inherits IDocumentableTreeItem
    Property Guid As String
    Property Name As String
    ''' <summary>The dashboard holding it: a parent link, not written with the report (as ISheet.Report).</summary>
    <NoSerialize>
    Property Dashboard As Dashboard
End Interface

''' <summary>
''' A folder of reports (ReportContainer).
''' </summary>
Public Interface IReportContainer
    Inherits IReportBase, IDocumentableTreeItemContainer, IContainer(Of IReportBase)
End Interface
