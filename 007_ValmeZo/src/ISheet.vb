Imports Sydadex.Sql

<SDL("SHEET")>
Public Interface ISheet
    Inherits IDocumentableTreeItem

    ' The sheet's own guid and name, written with it (as IPanel's and IReportBase's).
    Property Guid As String
    Property Name As String


    ''' <summary>
    ''' Report, Panels and VisiblePanels all carry NoSerialize, unlike the sheet settings that
    ''' follow.
    ''' </summary>
    <NoSerialize>
    Property Report As IReport
    <NoSerialize>
    Property Panels As IEnumerable(Of IPanel)
    <NoSerialize>
    ReadOnly Property VisiblePanels As IEnumerable(Of IPanel)
    Property Image As IImageBytes
    Property Layout As Layout
    Property IsVisible As Boolean
    Property PropagationMode As PropagationMode
    Property Predicates As Sql.ISydadexConsulta 'OBSOLETED: IS DEPRECATED, USE SheetPredicates

    Property SheetPredicates As IEnumerable(Of IQueryPredicateBase)

    Property Documentation As String

End Interface
