''' <summary>
''' A report or a folder of reports inside a dashboard (ReportBase).
''' </summary>
Public Interface IReportBase
    Inherits IDocumentableTreeItem
    Property Guid As String
    Property Name As String
End Interface

''' <summary>
''' A folder of reports (ReportContainer).
''' </summary>
Public Interface IReportContainer
    Inherits IReportBase
    Property Items As IEnumerable(Of IReportBase)
End Interface
