' Declares the contract for a panel report, which holds report-level query predicates and can
' execute its pending panels.
Imports ValmeZo
Imports System.Collections.Generic
Imports Sydadex.Sql

<SDL("PANEL REPORT")>
Public Interface IReport
    Inherits IReportBase, ICommonReport, IDocumentableTreeItemContainer

#Region "Serialized properties"

#Region "Predicates"
    Property ReportPredicates As IEnumerable(Of IQueryPredicateBase)


#End Region

#End Region

    Sub ExecutePendingPanels()

End Interface
