' Extension methods that navigate and maintain the dashboard → report → sheet → panel hierarchy.
' Parent links are set top-down by SetParents and copied sheets are re-linked by hand, so the
' upward lookups (Dashboard, Sheet.Report, panel.Sheet) depend on that wiring having run.
' Containers can nest reports at any depth, so FindParentOf, SetParents and ActualReports all
' recurse through them. Panels, predicates and business items are gathered by flattening sheets,
' and CopySheet, ExecuteAll and UsedBusinessItems build on those flattened views.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeReport


    <Extension> Function Dashboard(panel As IPanel) As IDashboard

        Return panel?.Sheet?.Dashboard

    End Function

    <Extension> Function Dashboard(sheet As ISheet) As IDashboard
        If sheet Is Nothing Then Return Nothing
        Return sheet.Report?.Dashboard
    End Function


    <Extension> Function SheetNameFromGuid(report As IReport, sheetGuid As String) As String
        If report Is Nothing Then Return Nothing
        Return report.Sheets?.EmptyIfNull _
            .FirstOrDefault(Function(sheet) sheet.Guid = sheetGuid)?.Name
    End Function


    ''' <summary>
    ''' No null check on p, so the caller must supply a predicate.
    ''' </summary>
    <Extension> Public Function IsAffectedBy(sheet As ISheet, p As PredicateBase) As Boolean
        Return p.AppliesTo(sheet)
    End Function

    <Extension> Friend Sub InitializeSheets(report As IReport, catalog As ICommonCatalog)
        ' Each element is cast to Sheet, and each one is copied into a local so that the lambda
        ' passed to LogTime.Log captures that iteration's sheet.
        For Each s As Sheet In report.Sheets
            Dim _sheet = s
            LogTime.Log($"InitializeSheet ({_sheet.Name})", Sub() _sheet.Initialize(catalog, report))
        Next
    End Sub

    <Extension> Public Sub ExecuteAll(report As IReport)
        ' ToList materialises every panel before flagging it. Marking all of them Expired first
        ' makes ExecutePendingPanels treat every panel as pending.
        Panels(report).ToList().ForEach(Sub(p) p.Expired = True)
        report.ExecutePendingPanels()
    End Sub

    <Extension> Public Function Panels(report As IReport) As IEnumerable(Of DataPanel)

        Return report.Sheets.SelectMany(Function(s) s.Paneles)

    End Function

    <Extension> Public Function VisiblePanels(report As IReport) As IEnumerable(Of DataPanel)

        Return report.Sheets.SelectMany(Function(sheet) sheet.VisiblePanels)

    End Function

    <Extension> Public Function CopySheet(report As Report, sheet As Sheet) As Sheet

        ' A serialize/deserialize round trip produces a deep copy, so the clone shares no panels
        ' or layout objects with the source.
        Dim result As Sheet = sheet.SydadexSerialize.SydadexDeserialize(Of Sheet)
        ' The copy gets a fresh Guid so lookups like SheetNameFromGuid can tell it apart from the
        ' source.
        result.Guid = CreateGuid(8)
        result.Report = report
        result.Name = report.Sheets.NextAvaliableName(Function(s) s.Name, result.Name)

        ' Panels come out of deserialization without the parent link, so each one is pointed back
        ' at the new sheet before Initialize runs.
        For Each panel As DataPanel In result.Layout.DataPanels
            panel.Sheet = result
        Next
        result.Initialize(sheet.Dashboard.Catalogo, report)
        ' Predicates are evaluated against the source sheet, so the copy is affected by the same
        ' filters as the original.
        result.PredicatesThatAffectsMe = report?.PredicatesThatAffects(sheet).ToList

        ' The copy lands right after the source. For example, if the source is at index 2 the copy
        ' goes to index 3; if the source is not in the list, IndexOf gives -1 and the copy goes to
        ' index 0.
        report.Sheets.Insert(report.Sheets.IndexOf(sheet) + 1, result)

        Return result

    End Function

    <Extension> Public Sub Initialize(items As IEnumerable(Of IReportBase), dashboard As Dashboard)
        SessionInformation.Add("InitializeAllReports",
                               Sub()
                                   ' Every item must actually be a ReportBase; the DirectCast
                                   ' throws otherwise. A null sequence is treated as empty.
                                   For Each r In items.EmptyIfNull : DirectCast(r, ReportBase).Initialize(dashboard) : Next
                               End Sub)
    End Sub

    ''' <summary>
    ''' Recursive top-down wiring of parent links. Every item gets the dashboard, Reports pass
    ''' themselves down to their sheets, and containers pass the same dashboard down to their
    ''' children.
    ''' </summary>
    <Extension> Public Sub SetParents(items As IEnumerable(Of IReportBase), dashboard As Dashboard)
        For Each report As IReportBase In items.EmptyIfNull
            report.Dashboard = dashboard
            If TypeOf report Is Report Then
                SetParents(report.Cast(Of Report).Sheets, DirectCast(report, Report))
            ElseIf TypeOf report Is ReportContainer Then
                SetParents(report.Cast(Of ReportContainer).Items, dashboard)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each sheet is linked to its report, then its panels are linked to that sheet.
    ''' </summary>
    <Extension> Private Sub SetParents(sheets As IEnumerable(Of Sheet), report As Report)
        For Each sheet As Sheet In sheets.EmptyIfNull()
            sheet.Report = report
            SetParents(sheet.Layout.DataPanels, sheet)
        Next
    End Sub

    <Extension> Private Sub SetParents(panels As IEnumerable(Of DataPanel), sheet As Sheet)
        For Each panel As DataPanel In panels.EmptyIfNull()
            panel.Sheet = sheet
        Next
    End Sub

    <Extension> Public Function PredicatesThatAffects(report As Report, sheet As Sheet) As IEnumerable(Of PredicateBase)
        Return report.Predicados.Predicados.Where(Function(p) sheet.IsAffectedBy(p))
    End Function


    ''' <summary>
    ''' Depth-first search by reference identity. It returns the innermost container that directly
    ''' holds the report, or Nothing when the report appears nowhere in the tree.
    ''' </summary>
    <Extension> Public Function FindParentOf(container As Sydadex.Sql.IContainer(Of IReportBase), report As IReportBase) As Sql.IContainer(Of IReportBase)
        For Each r As IReportBase In container.Items
            If r Is report Then Return container
            If TypeOf r Is Sql.IContainer(Of IReportBase) Then
                Dim parent As Sql.IContainer(Of IReportBase) = TryCast(r, Sql.IContainer(Of IReportBase)).FindParentOf(report)
                If parent IsNot Nothing Then Return parent
            End If
        Next
        Return Nothing
    End Function

    <Extension> Function UsedBusinessItems(report As Report) As IEnumerable(Of IBusinessItem)

        ' Starting from an empty array lets the Concat calls always chain. Duplicates are not
        ' removed.
        Dim bizs As IEnumerable(Of IBusinessItem) = New IBusinessItem() {}
        If Not report.Predicados.Predicados.IsNullOrEmpty Then bizs = bizs.Concat(report.Predicados.SubBusinessItems)
        Return bizs.Concat(report.Panels.SelectMany(Function(panel) panel.UsedBusinessItems))

    End Function

    ''' <summary>
    ''' A lazy iterator that flattens nested containers into just their Report instances. Items that
    ''' are neither a Report nor a container are skipped.
    ''' </summary>
    <Extension> Iterator Public Function ActualReports(items As IEnumerable(Of IReportBase)) As IEnumerable(Of Report)

        For Each x In items.EmptyIfNull
            If TypeOf x Is Report Then
                Yield x
            ElseIf TypeOf x Is IReportContainer Then
                For Each r As Report In ActualReports(TryCast(x, IReportContainer).Items) ' Warning: es recursivo!
                    Yield r
                Next
            End If
        Next

    End Function

End Module
