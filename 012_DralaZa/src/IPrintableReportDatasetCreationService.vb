' Contract for one callback that receives a printable report, a load-data flag and a DataSet.
Imports ValmeZo
Imports System.Data

Public Interface IPrintableReportDatasetCreationService
    Sub OnCreateDataset(ByVal report As PrintableReport, ByVal loadData As Boolean, ByVal ds As DataSet)
End Interface
