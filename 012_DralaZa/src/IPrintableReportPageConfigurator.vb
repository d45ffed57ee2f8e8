' Contract for updating an XtraReport's page configuration from a PrintableReport.
Imports ValmeZo
Imports DevExpress.XtraReports.UI

Public Interface IPrintableReportPageConfigurator
    Sub UpdatePageConfiguration(report As XtraReport, printableReport As PrintableReport)
End Interface
