' Hosts a report's sheets as tabs of a multiline tab control found in the template, with one
' SheetView per Sheet. Sheet views are built when both the report and the template are present.
' Their panel-selection events feed SelectedPanelView and its view model, but only after loading
' finishes. Reordering tabs rewrites the report's sheet order. Removed tabs are disposed. Export
' either composes a printable document from the selected sheet's panels or builds an Excel
' workbook with one worksheet per panel.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports DorsaVel

Namespace BellaLin.View
Public Class ReportDisposition
    Inherits Control
    Implements IPrintableWithCustomExport

#Region "Dependency Properties"

    ''' <summary>
    ''' Defaults to True. Changing it makes NewSheetCommand re-query its can-execute state, which
    ''' returns this value.
    ''' </summary>
    Public Shared ReadOnly AllowEditSheetsProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(AllowEditSheets), GetType(Boolean),
            GetType(ReportDisposition),
            New FrameworkPropertyMetadata(
                True,
                AddressOf OnAllowCreateSheetsChanged
            )
        )

    Public Shared ReadOnly ReportProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(Report), GetType(Report),
            GetType(ReportDisposition),
            New FrameworkPropertyMetadata(AddressOf OnReportChanged)
        )

    Public Shared ReadOnly SelectedSheetViewProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(SelectedSheetView), GetType(SheetView),
            GetType(ReportDisposition),
            New FrameworkPropertyMetadata(AddressOf OnSelectedSheetViewChanged)
        )

    ''' <summary>
    ''' This is a read-only key, so the view model can only be set inside this class. The
    ''' SelectedPanelView setter is where it is set.
    ''' </summary>
    Private Shared ReadOnly SelectedPanelViewModelPropertyKey As DependencyPropertyKey =
        DependencyProperty.RegisterReadOnly(
            NameOf(SelectedPanelViewModel), GetType(Reports.PanelViewModel),
            GetType(ReportDisposition),
            New FrameworkPropertyMetadata()
        )

    Public Shared ReadOnly SelectedPanelViewModelProperty As DependencyProperty = SelectedPanelViewModelPropertyKey.DependencyProperty

    Public Shared ReadOnly SelectedPanelViewProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(SelectedPanelView), GetType(PanelView),
            GetType(ReportDisposition),
            New FrameworkPropertyMetadata()
        )

#End Region

#Region "Campos"

    ''' <summary>
    ''' Stays False while LoadSheetViews rebuilds the tabs. RaiseSelectedPanelViewChanged ignores
    ''' events until it is True, so tab selections made during loading do not trigger content
    ''' loading.
    ''' </summary>
    Private SheetsInitialized As Boolean

    ''' <summary>
    ''' WithEvents lets the Handles clauses attach OnTabRemoved and OnReorder to whatever control
    ''' the template supplies.
    ''' </summary>
    Private WithEvents _TabControl As Wpf.Controls.TabControlMultiline

#End Region

#Region "Propiedades"

    Public Property AllowEditSheets As Boolean
        Get
            Return GetValue(AllowEditSheetsProperty)
        End Get
        Set(value As Boolean)
            SetValue(AllowEditSheetsProperty, value)
        End Set
    End Property

#Region "Report"

    Public Property Report As Report
        Get
            Return GetValue(ReportProperty)
        End Get
        Set(value As Report)
            SetValue(ReportProperty, value)
        End Set
    End Property

    Private ReadOnly Property Sheets As ObjectModel.ObservableCollection(Of Sheet)
        Get
            Return Report?.Sheets
        End Get
    End Property

#End Region

    Public Property SelectedSheetView As SheetView
        Get
            Return GetValue(SelectedSheetViewProperty)
        End Get
        Set(value As SheetView)
            SetValue(SelectedSheetViewProperty, value)
        End Set
    End Property

    Public Property SelectedPanelView As PanelView
        Get
            Return GetValue(SelectedPanelViewProperty)
        End Get
        Set(value As PanelView)
            SetValue(SelectedPanelViewProperty, value)
            ' The panel's DataContext becomes the selected view model. A null view gives a null
            ' view model.
            SetValue(SelectedPanelViewModelPropertyKey, CType(value, FrameworkElement)?.DataContext)
        End Set
    End Property

    Public ReadOnly Property SelectedPanelViewModel As Reports.PanelViewModel
        Get
            Return GetValue(SelectedPanelViewModelProperty)
        End Get
    End Property

#Region "Nueva hoja"

    Public ReadOnly Property NewSheetCommand As Wpf.Comando = New Wpf.Comando(Sub() NewSheet(), Function() AllowEditSheets)

#End Region

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Loads ReportDispositionTemplate.xaml from the assembly that defines the Application type.
    ''' The dictionary entry keyed by the ReportDisposition type becomes the default template for
    ''' every instance.
    ''' </summary>
    Shared Sub New()

        'Redefinimos el template
        Dim dic As New ResourceDictionary() With {
            .Source = New Uri($"pack://application:,,,/{Sydadex.Sql.ExtensionesDeAssembly.AssemblyName(GetType(Application).Assembly)};component/View/Themes/ReportDispositionTemplate.xaml", UriKind.Absolute)
        }
        TemplateProperty.OverrideMetadata(
            GetType(ReportDisposition),
            New FrameworkPropertyMetadata(
                dic(GetType(ReportDisposition))
            )
        )

    End Sub

    Public Sub New()

        MyBase.New()
    End Sub

#End Region

#Region "Métodos"

    Private Shared Sub OnAllowCreateSheetsChanged(rd As ReportDisposition, e As DependencyPropertyChangedEventArgs)

        rd.NewSheetCommand.RaiseCanExecuteChanged()

    End Sub

    ''' <summary>
    ''' LoadSheetViews is handed to SessionInformation.Add as a delegate, labelled with the report
    ''' name.
    ''' </summary>
    Private Shared Sub OnReportChanged(rd As ReportDisposition, e As DependencyPropertyChangedEventArgs)

        Sydadex.Sql.SessionInformation.Add($"OnReportChanged ({rd?.Report?.Name})",
            Sub() rd.LoadSheetViews()
        )

    End Sub

    ''' <summary>
    ''' Goes through the same gate as panel events, so a selection change during loading is ignored.
    ''' </summary>
    Private Shared Sub OnSelectedSheetViewChanged(rd As ReportDisposition, e As DependencyPropertyChangedEventArgs)
        rd.RaiseSelectedPanelViewChanged(rd, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' LoadSheetViews does nothing until _TabControl exists. Whichever comes last, the template or
    ''' the report, therefore builds the tabs.
    ''' </summary>
    Public Overrides Sub OnApplyTemplate()

        MyBase.OnApplyTemplate()

        _TabControl = CType(Template.FindName("TabControl", Me), Wpf.Controls.TabControlMultiline)
        LoadSheetViews()

    End Sub

    Public Sub MinimizePanels()

        If Not _TabControl Is Nothing Then
            For Each item In _TabControl.Items
                CType(item, SheetView).MinimizarPaneles()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds all tabs from Report.Sheets. A sheet marked EsVisible selects its tab, so the last
    ''' visible sheet ends up selected. An empty report gets one new sheet. If the first sheet has
    ''' no panels, a panel is added to the selected sheet view. With no report, the tabs are only
    ''' cleared and the panel selection refreshed.
    ''' </summary>
    Private Sub LoadSheetViews()

        SheetsInitialized = False

        If Not _TabControl Is Nothing Then

            ClearSheets()

            'Añadimos las Sheets
            If Not Sheets Is Nothing Then

                Sheets.ForEach(Sub(s) AddNewSheet(s))
                SheetsInitialized = True

                Dim Hoja = Sheets.FirstOrDefault()
                If Hoja Is Nothing Then
                    NewSheet()
                    Hoja = Sheets.First
                End If

                If Hoja.Paneles.Count = 0 Then
                    SelectedSheetView.NuevoPanel()
                End If

            Else
                OnSelectedItemChanged()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds the sheet created by the report and selects it as the last tab. NuevoPanel is then
    ''' called on SelectedSheetView, so this relies on that selection having made the new view the
    ''' selected sheet view.
    ''' </summary>
    Public Sub NewSheet()

        AddNewSheet(Report.NewSheet())
        _TabControl.SelectedIndex = _TabControl.Items.Count - 1
        SelectedSheetView.NuevoPanel()

    End Sub

    ''' <summary>
    ''' Every view built here is subscribed to SelectedPanelViewChanged. DisposeSheet removes that
    ''' handler again.
    ''' </summary>
    Private Function NewSheet(hoja As Sheet) As SheetView

        Dim view = New SheetView(hoja)
        AddHandler view.SelectedPanelViewChanged, AddressOf RaiseSelectedPanelViewChanged
        Return view

    End Function

    Private Sub AddNewSheet(hoja As Sheet)

        Dim item = NewSheet(hoja)
        _TabControl.Items.Add(item)

        If hoja.EsVisible Then
            _TabControl.SelectedItem = item
        End If

    End Sub

    ''' <summary>
    ''' Places the view right after sheetViewFrom; if sheetViewFrom sits at index 2, the new tab
    ''' goes to index 3. An unknown sheetViewFrom gives IndexOf -1, so the tab goes first. The
    ''' Report's sheet collection is not touched here.
    ''' </summary>
    Public Function InsertSheet(sheet As Sheet, sheetViewFrom As SheetView) As SheetView

        Dim newSheetView = NewSheet(sheet)
        _TabControl.Items.Insert(SheetViewIndex(sheetViewFrom) + 1, newSheetView)
        _TabControl.SelectedItem = newSheetView
        Return newSheetView

    End Function

    Public Function InsertNewSheet(sheet As Sheet, sheetViewFrom As SheetView) As SheetView

        Dim view = InsertSheet(sheet, sheetViewFrom)
        view.NuevoPanel()
        Return view

    End Function

    ''' <summary>
    ''' Only the tab is removed here. Disposal of the view happens in OnTabRemoved when the control
    ''' raises TabRemoved.
    ''' </summary>
    Public Sub RemoveSheet(sheetView As SheetView)

        If Not sheetView Is Nothing Then
            _TabControl.RemoveTabItem(sheetView)
        End If

    End Sub

    Private Function SheetViewIndex(view As SheetView)

        Return _TabControl.Items.IndexOf(view)

    End Function

    ''' <summary>
    ''' Unlike the other loops over Items, this one skips items that are not SheetView instead of
    ''' casting them.
    ''' </summary>
    Private Function SheetViews() As IEnumerable(Of SheetView)

        Return _TabControl.Items.Cast(Of Object)().Where(Function(item) TypeOf item Is SheetView).Select(Function(item) CType(item, SheetView))

    End Function

    Public Function SheetViewOf(sheet As Sheet) As SheetView

        ' Matches by reference, so a sheet with equal content but a different instance is not
        ' found.
        Return SheetViews.FirstOrDefault(Function(sv) sv.Sheet Is sheet)

    End Function

    ''' <summary>
    ''' Panels are minimized before each layout is saved, so every saved layout has the panels in
    ''' the minimized state.
    ''' </summary>
    Public Sub SaveLayouts()

        If Not _TabControl Is Nothing Then

            MinimizePanels()

            For Each item In _TabControl.Items
                CType(item, SheetView).GuardarLayout()
            Next

        End If

    End Sub

    Private Sub ClearSheets()

        ' OrderBy(IsSelected) puts False before True, so the selected tab is removed last. ToList
        ' takes a snapshot first, because removing tabs changes Items while looping.
        For Each sheetViewToRemove In _TabControl.Items.Cast(Of Object).Select(Function(item) CType(item, SheetView)).OrderBy(Function(item) item.IsSelected).ToList
            _TabControl.RemoveTabItem(sheetViewToRemove)
        Next

    End Sub

    Private Sub RaiseSelectedPanelViewChanged(sender As Object, e As EventArgs)
        If SheetsInitialized Then OnSelectedItemChanged()
    End Sub

    ''' <summary>
    ''' Loads the selected sheet's content if it is still pending, then mirrors its selected panel.
    ''' When no sheet is selected, the panel view and view model become Nothing.
    ''' </summary>
    Private Sub OnSelectedItemChanged()

        SelectedSheetView?.CargarContenidoSiDebe()
        SelectedPanelView = SelectedSheetView?.PanelViewSeleccionado

    End Sub

    Public Sub OnTabRemoved(sender As Object, e As DevExpress.Xpf.Core.TabControlTabRemovedEventArgs) Handles _TabControl.TabRemoved

        DisposeSheet(CType(e.Item, SheetView))

    End Sub

    Public Sub OnReportFontPropertiesMightHaveChanged()

        ' Only views whose content is already loaded are notified. The others will pick up the
        ' report settings when they load.
        If Not _TabControl Is Nothing Then
            For Each r In _TabControl.Items

                Dim view = CType(r, SheetView)

                If view.IsContentLoaded Then
                    view.NotifyPropertiesLinkedToReportMayHaveChanged()
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Makes Report.Sheets follow the tab order, moving each mismatched sheet to the tab's index.
    ''' For example, with tabs B,A,C and sheets A,B,C: at i=0, B is at index 1, so it is removed and
    ''' inserted at 0, giving B,A,C. At i=1 and i=2 the sheets already match.
    ''' </summary>
    Private Sub OnReorder() Handles _TabControl.TabItemMovidoEvent
        For i = 0 To _TabControl.Items.Count - 1
            Dim view As SheetView = _TabControl.Items(i)
            If Sheets.IndexOf(view.Sheet) <> i Then
                Sheets.Remove(view.Sheet)
                Sheets.Insert(i, view.Sheet)
            End If
        Next

        'Fuerzo guardar los paneles pendientes
        Report.ExecutePendingPanels()

    End Sub

    Private Sub DisposeSheet(s As SheetView)
        RemoveHandler s.SelectedPanelViewChanged, AddressOf RaiseSelectedPanelViewChanged
        s.Dispose()
    End Sub

    ''' <summary>
    ''' Disposes every sheet view but leaves the tabs in place.
    ''' </summary>
    Friend Sub Dispose()
        For Each r As SheetView In _TabControl.Items
            DisposeSheet(r)
        Next
    End Sub

    Private Function IsCustomPrintableForType(exportType As ExportTypes) As Boolean Implements IPrintableWithCustomExport.IsCustomPrintableForType
        ' Every export type except ExcelFast goes through CustomExport.
        Return exportType <> ExportTypes.ExcelFast
    End Function

    ''' <summary>
    ''' Xlsx builds one worksheet per panel. Every other type is exported from a composite link of
    ''' the panels.
    ''' </summary>
    Private Sub CustomExport(exportType As ExportTypes, file As System.IO.FileInfo) Implements IPrintableWithCustomExport.CustomExport

        Select Case exportType
            Case ExportTypes.Xlsx
                ExportToExcel(file)
            Case Else
                Exportacion.Exportar(PrintableLink, exportType, file)
        End Select

    End Sub

    ''' <summary>
    ''' Builds one templated link per panel of the selected sheet. A page break after each link
    ''' starts every panel on a new page.
    ''' </summary>
    Private Function PrintableLink() As DevExpress.Xpf.Printing.LinkBase

        Dim links As New List(Of DevExpress.Xpf.Printing.TemplatedLink)

        For Each pv As PanelView In SelectedSheetView.PanelViews()
            links.Add(CType(Exportacion.CrearDocumentoExportar(pv.CurrentView, Nothing), DevExpress.Xpf.Printing.TemplatedLink))
        Next

        Dim documento = New DevExpress.Xpf.Printing.CompositeLink(links)

        'Recorremos los links y poner un salto de página al final
        For Each link In documento.Links
            documento.PageBreaks.Add(
                New DevExpress.Xpf.Printing.PageBreakInfo(link) With {
                    .PageBreakAfter = True
                }
            )
        Next

        Return documento

    End Function

    ''' <summary>
    ''' The new document starts with one default worksheet. Each panel is exported to a temporary
    ''' xlsx file whose single worksheet (Single requires exactly one) is copied into a new sheet.
    ''' That sheet is named after the panel, or gets a default name if the panel has none. The
    ''' temporary file is then deleted.
    ''' </summary>
    Private Sub ExportToExcel(file As FileInfo)
        Using spreadsheet = New DevExpress.Xpf.Spreadsheet.SpreadsheetControl
            spreadsheet.CreateNewDocument()

            For Each pv As PanelView In SelectedSheetView.PanelViews()
                Using psp = New DevExpress.Xpf.Spreadsheet.SpreadsheetControl
                    Dim ficheroTemporal = Exportacion.Exportar(CType(pv, PanelView).CurrentView, ExportTypes.Xlsx, CType(pv, FrameworkElement).Name, False)

                    psp.LoadDocument(ficheroTemporal.FullName)

                    Dim ws As DevExpress.Spreadsheet.Worksheet
                    If String.IsNullOrEmpty(CType(pv, PanelView).Panel.Name) Then
                        ws = spreadsheet.Document.Worksheets.Add()
                    Else
                        ws = spreadsheet.Document.Worksheets.Add(CType(pv, PanelView).Panel.Name)
                    End If

                    ws.CopyFrom(psp.Document.Worksheets.Single())
                    ficheroTemporal.Delete()
                End Using
            Next

            ' The initial default worksheet is removed only after the panel sheets have been
            ' added.
            spreadsheet.Document.Worksheets.RemoveAt(0)
            spreadsheet.SaveDocument(file.FullName)

        End Using
    End Sub

#End Region

End Class
End Namespace
