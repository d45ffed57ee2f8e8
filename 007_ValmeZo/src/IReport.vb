Imports Sydadex.Sql

''' <summary>
''' Represents a report, which defines a group of views related to an analysis context or domain.
''' </summary>
<SDL("PANEL REPORT")>
Public Interface IReport
    Inherits IReportBase
    Inherits IDocumentableTreeItemContainer

    Property IsVisible As Boolean

    ''' <summary>
    ''' Defines the report query.  These predicates are shared by all report panels.
    ''' </summary>
    Property Predicates As Sql.ISydadexConsulta 'OBSOLETED: IS DEPRECATED, USE ReportPredicates

    ''' <summary>
    ''' Replaces Predicates, which is typed as ISydadexConsulta rather than a predicate list.
    ''' </summary>
    Property ReportPredicates As IEnumerable(Of IQueryPredicateBase)

    ''' <summary>
    ''' Holds concrete Sheet objects, not ISheet, in an ObservableCollection, so adding or removing
    ''' sheets raises change notifications.
    ''' </summary>
    Property Sheets As ObjectModel.ObservableCollection(Of Sheet)


    Function NewSheet() As Sheet
    Function InsertNewSheet(index As Integer) As Sheet
    Sub ExecutePendingPanels()

End Interface
