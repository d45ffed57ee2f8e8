' Copies a report into a dashboard or report container and walks the items nested inside a
' container. ImportReport finds the owning dashboard, checks that both sides use the same catalog,
' and then adds a serialized copy of the report. AllReportsBase yields the items of nested
' containers depth first.
Imports ValmeZo
Imports Sydadex.Sql


Public Module ExtensionsOfReportContainer


    <System.Runtime.CompilerServices.Extension()>
    Public Function ImportReport(container As IContainer(Of IReportBase), report As Report) As Report

        ' Items inside a ReportContainer are checked against that container's dashboard.
        Dim dashboardOfContainer As Dashboard = Nothing
        If TypeOf container Is Dashboard Then
            dashboardOfContainer = container
        ElseIf TypeOf container Is ReportContainer Then
            dashboardOfContainer = container.Cast(Of ReportContainer).Dashboard
        Else
            Throw New SydadexException(Common.Language.Literals.TheReportWillBeImportedInAnUnexpectedPlace)
        End If


        If dashboardOfContainer.CatalogGuid <> report.Dashboard.CatalogGuid Then
            Throw New SydadexException(Common.Language.Literals.TheReportsDoNotUseTheSameCatalogs)
        End If

        report.Dashboard.Catalogo = dashboardOfContainer.Catalogo

        ' The round trip creates a separate Report, and that copy is the one added and returned.
        Dim imported = report.SydadexSerialize.SydadexDeserialize(Of Report)
        imported.Initialize(dashboardOfContainer)
        container.AddItem(imported)

        Return imported

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Iterator Function AllReportsBase(container As IContainer(Of IReportBase)) As IEnumerable(Of IReportBase)
        ' Each item comes before its contents, so container C holding report R yields C and then
        ' R.
        For Each r In EmptyIfNull(container.Items)
            Yield r
            If TypeOf r Is IReportContainer Then
                For Each itemOfOtherReportContainer In AllReportsBase(r)
                    Yield itemOfOtherReportContainer
                Next
            End If
        Next
    End Function

End Module
