Imports System.Data

Public Interface IPrintableReportService
    ''' <summary>
    ''' Both members receive a PrintableReport, and UpdatePageConfiguration gets its target
    ''' only as IServiceProvider.
    ''' </summary>
    Sub OnCreateDataset(report As PrintableReport, loadData As Boolean, ds As DataSet)

    ''' <summary>
    ''' Updates the report's page configuration, including paper, margins, paging, etc.
    ''' </summary>
    Sub UpdatePageConfiguration(xtraReport As IServiceProvider, printableReport As PrintableReport)

End Interface
