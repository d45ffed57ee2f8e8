' Extension methods that copy, duplicate, initialize and navigate the report tree: a dashboard
' holds reports and report containers, a report holds sheets, and a sheet holds data panels. A
' copy is made by a serialize and deserialize round trip or by a clone. The copy then gets a new
' GUID and a free name, and it is initialized and inserted next to its source. SetParents sets the
' Dashboard, Report and Sheet back references from the top down. FindParentOf and ActualReports
' search nested containers depth first.
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Sql


Public Module ExtensionesDeReport

    <Runtime.CompilerServices.Extension>
    Friend Sub InitializeSheets(report As IReport, catalog As ICommonCatalog)
        For Each sheet In report.Sheets
            sheet.Initialize(catalog, report)
        Next
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub ExecuteAll(report As IReport)
        ' ToList takes a snapshot before any panel is flagged, so ExecutePendingPanels receives
        ' every panel as expired.
        For Each p In report.Panels.ToList
            p.Expired = True
        Next
        report.ExecutePendingPanels()
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function Panels(report As IReport) As IEnumerable(Of DataPanel)
        ' The result is lazy, so report.Sheets is read again on each enumeration.
        Return report.Sheets.SelectMany(Function(s) s.Paneles)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CopySheet(report As Report, sheet As Sheet) As Sheet
        Dim newsheet = sheet.SydadexSerialize.SydadexDeserialize(Of Sheet)
        newsheet.Guid = Maths.CreateGuid(8)
        newsheet.Report = report
        ' The name comes from NextAvaliableName over the report's current sheet names, seeded with
        ' the copied name.
        newsheet.Name = report.Sheets.NextAvaliableName(Function(s) s.Name, newsheet.Name)
        ' After deserialization, each panel is pointed at the new sheet.
        For Each panel In newsheet.Layout.DataPanels
            panel.Sheet = newsheet
        Next
        newsheet.Initialize(sheet.Dashboard.Catalogo, report)
        ' The predicate list is built from the predicates that affect the source sheet.
        newsheet.PredicatesThatAffectsMe = If(report Is Nothing, Nothing, PredicatesThatAffects(report, sheet).ToList)

        ' The copy goes right after its source: a source at index 2 puts the copy at index 3 and
        ' moves later sheets up by one.
        report.Sheets.Insert(report.Sheets.IndexOf(sheet) + 1, newsheet)
        Return newsheet
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function Duplicate(report As Report) As IReport

        Dim newreport = report.SydadexClone
        For Each sheet In newreport.Sheets
            ' The original is found before RefreshGuid runs, while the clone still has the source
            ' sheet's GUID.
            Dim oldsheet = report.Sheets.First(Function(s) s.Guid = sheet.Guid)
            sheet.RefreshGuid()
            For Each panel In sheet.Paneles
                panel.RefreshGuid()
            Next
            ' A predicate that filters the old GUID gets the new one instead: with A renewed to
            ' A', the set {A, B} becomes {B, A'}.
            For Each p In newreport.Predicados.Predicados
                If p.SheetsFiltered.EmptyIfNull.Contains(oldsheet.Guid) Then
                    p.SheetsFiltered = p.SheetsFiltered.Except({oldsheet.Guid}).Concat({sheet.Guid})
                End If
            Next
        Next
        ' The search starts at the dashboard, so a report inside a nested container is inserted
        ' into that container.
        Dim parent = report.Dashboard.FindParentOf(report)
        newreport.Name = parent.Items.NextAvaliableName(Function(r) r.Name, newreport.Name)
        parent.InsertItem(newreport, report)

        newreport.Initialize(report.Dashboard)

        Return newreport
    End Function


    <Runtime.CompilerServices.Extension>
    Public Iterator Function ActualReports(items As IEnumerable(Of IReportBase)) As IEnumerable(Of Report)

        For Each item In items.EmptyIfNull
            ' Items that are neither a report nor a container are skipped.
            If TypeOf item Is Report Then
                Yield DirectCast(item, Report)
            ElseIf TypeOf item Is IContainer(Of IReportBase) Then
                For Each r In DirectCast(item, IContainer(Of IReportBase)).AllReportsBase().OfType(Of Report)
                    Yield r
                Next
            End If
        Next

    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub Initialize(items As IEnumerable(Of IReportBase), dashboard As Dashboard)
        For Each r In items.EmptyIfNull
            ' Each item must derive from ReportBase, because any other IReportBase implementation
            ' fails the DirectCast.
            DirectCast(r, ReportBase).Initialize(dashboard)
        Next
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetParents(items As IEnumerable(Of IReportBase), dashboard As Dashboard)
        For Each r In items.EmptyIfNull
            ' Items in nested containers get the same dashboard. Each report passes itself down as
            ' the Report of its sheets, and each sheet passes itself down to its panels.
            r.Dashboard = dashboard
            If TypeOf r Is Report Then
                Call SetParents(r.Cast(Of Report).Sheets, r.Cast(Of Report))
            ElseIf TypeOf r Is ReportContainer Then
                Call SetParents(r.Cast(Of ReportContainer).Items, dashboard)
            End If
        Next
    End Sub

    <Runtime.CompilerServices.Extension>
    Private Sub SetParents(sheets As IEnumerable(Of Sheet), report As Report)
        For Each s In sheets.EmptyIfNull
            s.Report = report
            SetParents(s.Layout.DataPanels, s)
        Next
    End Sub

    <Runtime.CompilerServices.Extension>
    Private Sub SetParents(panels As IEnumerable(Of DataPanel), sheet As Sheet)
        For Each p In panels.EmptyIfNull
            p.Sheet = sheet
        Next
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function PredicatesThatAffects(report As Report, sheet As Sheet) As IEnumerable(Of PredicateBase)
        Return report.Predicados.Predicados.Where(Function(p) sheet.IsAffectedBy(p))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function FindParentOf(container As IContainer(Of IReportBase), report As IReportBase) As IContainer(Of IReportBase)
        ' Compares by reference and searches depth first. It returns the container that holds the
        ' report directly, or Nothing when no level holds it.
        For Each item In container.Items
            If item Is report Then
                Return container
            ElseIf TypeOf item Is IContainer(Of IReportBase) Then
                Dim parentOfContainerOtherReportDiscriminator = FindParentOf(item, report)
                If parentOfContainerOtherReportDiscriminator IsNot Nothing Then

                    Return parentOfContainerOtherReportDiscriminator
                End If
            End If
        Next
        Return Nothing
    End Function


End Module


Public Module ExtensionesDeSheet

#Region "Set/Unset Selected Sheet"

    <Runtime.CompilerServices.Extension>
    Public Sub SetSelected(sheet As Sheet)
        If sheet.Report IsNot Nothing Then
            ' Only the given sheet becomes visible and every other sheet of its report is hidden.
            ' A sheet with no report is left unchanged.
            EmptyIfNull(sheet.Report.Sheets).ForEach(Sub(s) s.EsVisible = sheet Is s)
        End If

    End Sub

#End Region

End Module
