Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' BellaLin's jobs that rest on ValmeZo: a user business item's formula is accepted only when the parameters it
''' uses are defined (PanelUserBusinessItemProperties.GuardarCambios); the write-back of a data input panel
''' (AnalysisPanelViewModel.AceptarCambiosCommand); a grid cell's filter (AnalysisGridViewHelper's menu); the
''' save-as of the backstage (RibbonBackstageSaveAsTab) and the open of a dashboard file (AppViewModel.OpenFile).
''' </summary>
Public Class BellaLinTests

    <Fact>
    Public Sub UserBusinessItemFormulaNeedsItsParametersDefined()
        Dim expr = "s.amount > @limit".ToExpression
        Dim dashboard As New Dashboard()
        Assert.False(expr.CheckExpressionParameters(dashboard, Nothing))
        dashboard.Parameters = {New Parameter With {.Key = "@limit"}}
        Assert.True(expr.CheckExpressionParameters(dashboard, Nothing))
    End Sub

    ''' <summary>A shown dashboard on the sales catalog of ModelTests with one panel by region.</summary>
    Private Shared Function SalesDashboard(pg As IDataSource, table As String, ByRef panel As DataPanel) As Dashboard
        Dim catalogFile = Path.Combine(Path.GetTempPath, $"{table}.metadata")
        File.WriteAllText(catalogFile, ModelTests.SalesCatalog(pg, table).SydadexSerialize)
        Dim dashboard As New Dashboard(New FileInfo(catalogFile))
        Dim report = dashboard.NewReport("Sales")
        Dim sheet = report.Sheets.Single()
        panel = sheet.NuevoPanel("SELECT [Region], [Amount] FROM DATABASE [shop]")
        sheet.EsVisible = True
        report.IsVisible = True
        Return dashboard
    End Function

    <Fact>
    Public Async Function DataInput_AcceptChangesRunsTheRowActionForEachEditedRowThenRunsThePanelAgain() As Task
        Dim pg = ModelTests.Postgres()
        Dim table = $"bll_sales_{Guid.NewGuid.ToString("N").Substring(0, 8)}"
        Try
            ModelTests.Scalar(pg, $"create table {table}_in (region varchar(10), amount int)")
            Dim panel As DataPanel = Nothing
            Dim dashboard = SalesDashboard(pg, table, panel)
            dashboard.AllowDataInput = True
            panel.Consulta.Columns.Cast(Of QueryColumn).Last.DataInputType = ColumnDataInputType.FreeText
            panel.DataInputBussinessActionForRows = $"INSERT INTO {table}_in (region, amount) VALUES (@Region, @Amount)"
            Assert.True(panel.EsPanelDataInput)

            panel.DataTable.Rows.Cast(Of DataRow).Single(Function(r) CStr(r("Region")) = "N")("Amount") = 10
            Await panel.AceptarCambiosAsync()

            Assert.Equal("N|10", CStr(ModelTests.Scalar(pg, $"select string_agg(region || '|' || amount, ',') from {table}_in")))
            Assert.Equal({"N|3", "S|5"}, panel.DataTable.Rows.Cast(Of DataRow).Select(Function(r) $"{r("Region")}|{r("Amount")}").OrderBy(Function(s) s))
        Finally
            ModelTests.Scalar(pg, $"drop table if exists {table}; drop table if exists {table}_in")
        End Try
    End Function

    <Fact>
    Public Sub GridCellFilter_FiltersTheReportsPanelsOnTheCellsValue()
        Dim pg = ModelTests.Postgres()
        Dim table = $"bll_sales_{Guid.NewGuid.ToString("N").Substring(0, 8)}"
        Try
            Dim panel As DataPanel = Nothing
            Dim dashboard = SalesDashboard(pg, table, panel)
            Dim region = panel.Consulta.Columns.Cast(Of QueryColumn).First
            panel.ParentReport.Predicados.FilterColumn(region, "S", OperatorType.NotEqual)
            panel.ExcuteAsync().Wait()
            Assert.Equal({"N|3"}, panel.DataTable.Rows.Cast(Of DataRow).Select(Function(r) $"{r("Region")}|{r("Amount")}"))
        Finally
            ModelTests.Scalar(pg, $"drop table if exists {table}")
        End Try
    End Sub

    <Fact>
    Public Sub SaveAs_GoesToTheDocumentServerSaveAsRegisteredForTheTypeElseToAFileThatOpensBack()
        Dim pg = ModelTests.Postgres()
        Dim table = $"bll_sales_{Guid.NewGuid.ToString("N").Substring(0, 8)}"
        Try
            Dim panel As DataPanel = Nothing
            Dim dashboard = SalesDashboard(pg, table, panel)
            panel.Name = "byRegion"
            ' No document server save-as for the type: the backstage tab asks for a file.
            Assert.Null(dashboard.SaveAsInDocumentServer())
            Dim saved As Dashboard = Nothing
            ExtensionesDeSaveable.RegisterCustomSaveAsInDocumentServer(Of Dashboard)(Function(d)
                                                                                         saved = d
                                                                                         Return True
                                                                                     End Function)
            Assert.True(dashboard.SaveAsInDocumentServer())
            Assert.Same(dashboard, saved)

            ' Saved as a file, it opens back as the window opens one (AppViewModel.ReadDashboard); the file does not
            ' name its catalog's file, so the window's handler has the user choose it (ExtensionesDeReport.ChangeCatalog).
            Dim file = New FileInfo(Path.Combine(Path.GetTempPath, $"{table}.rep"))
            dashboard.SaveAs(file.ToFileLocation)
            Dim chooseCatalog = Sub(e As DashboardCatalogErrorEventArgs) e.Dashboard.CatalogDefinition = dashboard.CatalogDefinition
            AddHandler Dashboard.ImposibleAccederCatalogo, chooseCatalog
            Try
                Dim back = Dashboard.Abrir(New ReportDefinition(file.ToFileLocation))
                Dim panels = back.ActualReports.Single.Sheets.Single.Layout.DataPanels.ToList
                Assert.Equal({"byRegion"}, panels.Select(Function(p) p.Name))
                Assert.Equal({"Region", "Amount"}, panels(0).Consulta.Columns.Select(Function(c) c.Alias))
            Finally
                RemoveHandler Dashboard.ImposibleAccederCatalogo, chooseCatalog
            End Try
        Finally
            ModelTests.Scalar(pg, $"drop table if exists {table}")
        End Try
    End Sub

End Class
