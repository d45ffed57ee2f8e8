Public Module ExtensionsOfReportContainer

    ''' <summary>
    ''' Importa un informe contenido en un contenedor externo a este (normalmente, <see cref="Dashboard"/>).
    ''' </summary>
    ''' <param name="container">Contenedor en el que se importará el informe</param>
    ''' <param name="report">Informe externo a importar</param>
    ''' <returns>Una copia del informe original añadido al contenedor y en la que se han actualizado las referencias posibles a otros objetos del contenedor.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ImportReport(container As IContainer(Of IReportBase), report As Report) As Report
        Dim containerDashBoard As Dashboard = Nothing
        ' Only a Dashboard or a ReportContainer is accepted, and any other container throws before
        ' anything is changed.
        If TypeOf container Is Dashboard Then
            containerDashBoard = DirectCast(container, Dashboard)
        ElseIf TypeOf container Is ReportContainer Then
            containerDashBoard = DirectCast(container, ReportContainer).Dashboard
        Else
            Throw New SydadexException(Language.Literals.TheReportWillBeImportedInAnUnexpectedPlace)
        End If
        'control de datasources (los itemsource se vuelven a enlazar al finalizar el proceso)
        If containerDashBoard.CatalogGuid <> report.Dashboard.CatalogGuid Then
            Throw New SydadexException(Language.Literals.TheReportsDoNotUseTheSameCatalogs)
        End If
        ' This changes the source report's dashboard, which then shares the target's catalog
        ' object before it is serialized.
        report.Dashboard.Catalogo = containerDashBoard.Catalogo
        ' A serialize and deserialize round trip gives a detached copy, so the source report never
        ' joins this container.
        Dim clonedReport = report.SydadexSerialize.SydadexDeserialize(Of Report)
        ' The copy is bound to the target dashboard before it is added to the container.
        clonedReport.Initialize(containerDashBoard)
        container.AddItem(clonedReport)
        Return clonedReport
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Iterator Function AllReportsBase(container As IContainer(Of IReportBase)) As IEnumerable(Of IReportBase)
        For Each report In container.Items.EmptyIfNull
            Yield report
            If TypeOf report Is IReportContainer Then
                For Each subitem In DirectCast(report, IReportContainer).AllReportsBase
                    Yield subitem
                Next
            End If
        Next
    End Function
End Module
