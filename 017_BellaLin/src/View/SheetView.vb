' Shows one sheet of a dashboard as a tab, loading its docked panel layout lazily the first time
' the sheet is visible and tracking which panel is selected. Adding or copying panels, docking
' reorders and document group changes copy the layout from the dock controls back into the sheet
' model. After that, the sheet's panel caches are refreshed and each panel's view model is
' notified. Commands for renaming, closing and copying panels are disabled while the dashboard is
' read-only. The constructor attaches handlers to the sheet and to a shared catalog language
' event, and Dispose detaches them and releases the panel views' resources.
Option Strict On
Imports BellaLin.Models
Imports ValmeZo
Imports System.Windows
Imports DorsaVel
Imports DorsaVel.Reports
Imports DevExpress.Xpf.Docking
Imports Sydadex.Sql

Namespace BellaLin.View
Partial Public Class SheetView

    Inherits Wpf.Controls.SydadexTabItem

    ''' <summary>
    ''' Labels passed to SessionInformation.Add along with the work of building the view and of
    ''' loading its content.
    ''' </summary>
    Friend Shared ReadOnly NewSheetLogName As String = $"New {GetType(SheetView).Name}"
    Friend Shared ReadOnly LoadSheetContentLogName As String = $"Load {GetType(SheetView).Name} content"

    <ModelProperty>
    Public Property Name As String
    <ModelProperty>
    Public Property EsVisible As Boolean
    <ModelProperty>
    Public Property PropagationMode As PropagationMode
    Public ReadOnly Property PluginBarItems As IEnumerable(Of DevExpress.Xpf.Bars.BarItem)
        Get
            ' Nothing when Application.Plugin is Nothing.
            Return Application.Plugin?.GetSheetBarItems(Sheet)
        End Get
    End Property

    Public ReadOnly Property Sheet As Sheet
    Public Sub New(sheet As Sheet)
        ' Set before the logged work, because that work and the handlers below read Sheet.
        _Sheet = sheet

        SessionInformation.Add(NewSheetLogName, Sub()

                                                    InitializeComponent()
                                                    DataContext = New TwoWayViewModelClon(Of Sheet)(sheet, Me)
                                                    ' Hidden sheets skip loading here; their panels are
                                                    ' built later by CargarContenidoSiDebe.
                                                    If Me.Sheet.EsVisible Then CargarContenidoSiDebe()

                                                End Sub)


        AddHandler Me.Sheet.IsVisibleChanged, AddressOf OnIsVisibleChanged

        ' A shared event keeps a reference to this view through the handler, which is why Dispose
        ' removes it.
        AddHandler ValmeZo.ExtensionesDeCatalogos.CatalogSelectedLanguageChanged, AddressOf OnCatalogLanguageChanged
    End Sub

    Public ReadOnly Property IsContentLoaded As Boolean
    ''' <summary>
    ''' IsContentLoaded is set only after LoadLayout returns, so repeated calls load once, and a
    ''' failed load is tried again on the next call. Each layout panel must be a DataPanel and
    ''' becomes a PanelView owned by this sheet view.
    ''' </summary>
    Public Sub CargarContenidoSiDebe()
        If Not IsContentLoaded Then
            SessionInformation.Add(LoadSheetContentLogName, Sub()
                                                               DockLayout.LoadLayout(Me.Sheet.Layout, Function(panel) New PanelView(CType(panel, DataPanel), Me))
                                                               _IsContentLoaded = True
                                                           End Sub)
        End If
    End Sub
#Region "Selección de panel"
    Public Event SelectedPanelViewChanged As EventHandler

    Private _PanelViewSeleccionado As PanelView
    Public ReadOnly Property PanelViewSeleccionado As PanelView
        Get
            Return _PanelViewSeleccionado
        End Get
    End Property

    ''' <summary>
    ''' The old panel's flag is cleared before the new one is set, so at most one panel in the sheet
    ''' is marked. Passing Nothing clears the selection, and the event fires even when the same
    ''' panel is chosen again.
    ''' </summary>
    Private Sub SetSelectedPanelView(newSelection As PanelView)
        If _PanelViewSeleccionado IsNot Nothing Then _PanelViewSeleccionado.IsTheSelectedPanelInSheet = False
        _PanelViewSeleccionado = newSelection
        If newSelection IsNot Nothing Then newSelection.IsTheSelectedPanelInSheet = True
        RaiseEvent SelectedPanelViewChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Enabled only while some sheet panel has a selection; ClearSelection re-evaluates it
    ''' afterwards.
    ''' </summary>
    Public ReadOnly Property ClearSelectionCommand As New Comando(Sub() ClearSelection(), Function() Sheet.Paneles.Any(Function(p) p.TieneSeleccion))

#End Region

#Region "Cerrar paneles de documento"
    ''' <summary>
    ''' The command parameter is the panel itself; any non-DocumentPanel parameter leaves the
    ''' command disabled.
    ''' </summary>
    Public ReadOnly Property RenameDocumentPanelCommand As New Comando(Sub(panel) RenamePanel(CType(panel, LayoutPanel)), Function(dp) Not GlobalViewModel.Singleton.IsReadOnly(Sheet.Dashboard) AndAlso TypeOf dp Is DocumentPanel)

    Public ReadOnly Property CloseDocumentPanelCommand As New Comando(Sub(documentPanel) CloseDocumentPanel(CType(documentPanel, DocumentPanel)), Function(dp) Not GlobalViewModel.Singleton.IsReadOnly(Sheet.Dashboard) AndAlso TypeOf dp Is DocumentPanel)

    Public Property CopyPanelCommand As New Comando(Sub(p) CopyPanel(CType(p, PanelViewModel)), Function() Not GlobalViewModel.Singleton.IsReadOnly(Sheet.Dashboard))

    ''' <summary>
    ''' The duplicate goes through the same path as a new panel, so it is shown, activated and saved
    ''' into the sheet layout.
    ''' </summary>
    Public Sub CopyPanel(panelViewModel As PanelViewModel)
        Dim p = panelViewModel.Panel.Duplicar
        NuevoPanel(p)
    End Sub

    Public Sub MinimizarPaneles()
        ' Acts only when exactly one floating group exists, and expects that group to hold exactly
        ' one PanelView.
        If DockLayout.FloatGroups.Count = 1 Then
            CType(DockLayout.FloatGroups.Single.Items.Single, PanelView).MaximizeMinimize()
        End If
    End Sub

    Public Sub RenamePanel(ByVal panel As LayoutPanel)
        DockLayout.Rename(panel)
    End Sub

    Private Sub CloseDocumentPanel(ByVal documentPanel As DocumentPanel)
        If UserInteraction.Question(ValmeZo.Language.Literals.AskEnsureWantToDeleteThisGroupOfPanels) Then
            ' The manager is looked up from the panel, because a document panel can sit in a
            ' nested DockLayoutManager rather than in DockLayout.
            LayoutItemsHelper.GetDockLayoutManager(documentPanel).DockController.Close(documentPanel)
        End If
    End Sub
#End Region

#Region "Eliminar paneles"
    Public Sub NuevoPanel()
        Dim p = Sheet.NuevoPanel
        NuevoPanel(p)
    End Sub

    ''' <summary>
    ''' The layout is saved last so that the sheet model includes the new panel.
    ''' </summary>
    Public Sub NuevoPanel(p As DataPanel)
        Dim pv As New PanelView(p, Me)
        tabControl.Add(pv)
        DockLayout.ActiveDockItem = pv
        SaveSheetLayout()
    End Sub

#End Region

    Friend Function PanelViews() As IEnumerable(Of PanelView)
        ' Only PanelViews in the visual tree under the layout root are returned.
        Return DockLayout.LayoutRoot.VisualTreeDescendants(Of PanelView)
    End Function

    Public Sub NotifyReportUpdateRequested()
        For Each pv As PanelView In PanelViews()
            ' Each panel's DataContext must be a PanelViewModel.
            DirectCast(DirectCast(pv, FrameworkElement).DataContext, PanelViewModel).NotifyReportUpdateRequested()
        Next
    End Sub

    Public Sub NotifyPropertiesLinkedToReportMayHaveChanged()
        For Each privm In PanelViews()
            DirectCast(privm.DataContext, PanelViewModel).NotifyPropertiesLinkedToReportMayHaveChanged()
        Next
    End Sub


    Public Sub OnReorder(sender As Object, e As DevExpress.Xpf.Docking.Base.DockOperationCompletedEventArgs)
        ' Restores the panel layout that OnBeforeReorder saved just before a reorder or dock of a
        ' PanelView.
        If e.DockOperation.IsIn(DockOperation.Reorder, DockOperation.Dock) AndAlso TypeOf e.Item Is PanelView Then
            e.Item.Cast(Of PanelView).RestoreLayout()
        End If
        ' Float and Move operations do not write the sheet layout; every other completed operation
        ' does.
        If Not {DockOperation.Float, DockOperation.Move}.Contains(e.DockOperation) Then
            SaveSheetLayout()
        End If
    End Sub

    Public Sub OnBeforeReorder(sender As Object, e As DevExpress.Xpf.Docking.Base.DockOperationStartingEventArgs)
        If e.DockOperation.IsIn(DockOperation.Reorder, DockOperation.Dock) AndAlso TypeOf e.Item Is PanelView Then
            e.Item.Cast(Of PanelView).SaveLayout()
        End If
    End Sub

    Private Sub OnDockItemActivated(sender As Object, e As DevExpress.Xpf.Docking.Base.DockItemActivatedEventArgs)
        Dim selectedPanelView As PanelView = Nothing
        If TypeOf e.Item Is PanelView Then
            selectedPanelView = CType(e.Item, PanelView)
        ElseIf TypeOf e.Item Is DocumentPanel Then
            ' A document panel's content is a nested manager, and its active PanelView becomes the
            ' selection; any other item clears the selection.
            Dim layoutItem = CType(e.Item.Cast(Of DocumentPanel).Content, DockLayoutManager)
            If TypeOf layoutItem.ActiveDockItem Is PanelView Then
                selectedPanelView = CType(layoutItem.ActiveDockItem, PanelView)
            End If
        End If
        SetSelectedPanelView(selectedPanelView)
    End Sub

    Private Sub OnIsVisibleChanged()
        ' Making the sheet visible also selects its tab; hiding it does nothing here.
        If Sheet.EsVisible Then
            If Not Me.IsSelected Then Me.IsSelected = True
        End If
    End Sub

    Private Sub OnDocumentGroupSelectionChanged()
        ' Skipped until the layout has been loaded into the dock controls, since saving copies
        ' from those controls into Sheet.Layout.
        If IsContentLoaded Then
            SaveSheetLayout()
            Sheet.ExecutePendingPanels()
        End If
    End Sub
    Public Sub ClearSelection()
        Sheet.ClearSelection()
        For Each p In PanelViews()
            p.ClearSelection()
        Next
        ClearSelectionCommand.RaiseCanExecuteChanged()
    End Sub

    Public Sub SaveSheetLayout()
        ' Order matters: the layout is copied into Sheet.Layout, panels are updated from it, the
        ' visible-panel cache is cleared, and only then are view models told. Each DataContext
        ' must be an AnalysisPanelViewModel.
        ExtensionesDeLayout.Load(Sheet.Layout, tabControl)
        Sheet.UpdatePanelsFromLayout()
        Sheet.ClearCachedVisiblePanels()
        PanelViews.ForEach(Sub(pv) DirectCast(pv.DataContext, AnalysisPanelViewModel).RaiseSheetPanelsMightHaveChanged)
    End Sub

    ''' <summary>
    ''' Beyond SaveSheetLayout, also saves each PanelView's own layout; does nothing before content
    ''' is loaded.
    ''' </summary>
    Public Sub GuardarLayout()
        If _IsContentLoaded Then
            SaveSheetLayout()

            For Each terminal In tabControl.Terminals
                If TypeOf terminal Is PanelView Then
                    Dim panel = DirectCast(terminal, PanelView)
                    panel.SaveLayout()
                End If
            Next
        End If
    End Sub

    Private Sub OnCatalogLanguageChanged(cat As ICommonCatalog, newSelectedLanguage As Languages)
        ' Applies only to sheets whose content is not loaded and only to this dashboard's catalog,
        ' resetting automatic column names in each panel query.
        If Not IsContentLoaded Then
            If cat Is Sheet.Dashboard?.Catalogo Then
                For Each bp In Sheet.Paneles
                    If bp.PanelQuery IsNot Nothing Then
                        bp.PanelQuery.Columns.OfType(Of QueryColumn).ForgetAutomaticColumnsNames()
                    End If
                Next
            End If
        End If
    End Sub


    Friend Sub Dispose()
        ' Unlinks the managers, removes both handlers added in the constructor, then clears each
        ' panel view's resources.
        Me.DockLayout.UnlinkAllLinkedManagersEachOther
        RemoveHandler Sheet.IsVisibleChanged, AddressOf OnIsVisibleChanged
        RemoveHandler ValmeZo.ExtensionesDeCatalogos.CatalogSelectedLanguageChanged, AddressOf OnCatalogLanguageChanged
        For Each pv As PanelView In PanelViews()
            pv.ClearResources()
        Next
    End Sub


End Class

End Namespace
