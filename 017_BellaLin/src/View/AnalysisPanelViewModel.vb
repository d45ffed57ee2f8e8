' Backs a dashboard panel in the analysis view by combining the global read-only rule, the panel's
' filter dependencies and its data-input commands. DependantPanels caches the list of panels this
' panel depends on, and FilteringPanels and ExistsAnyPanelException are both derived from that
' list and from Panel.NotFilteringPanels. RaiseSheetPanelsMightHaveChanged must be called when the
' sheet-to-view mapping changes, so that the cache is rebuilt and bindings on all three properties
' are refreshed.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Reports
Imports DevExpress.Xpf.Bars

Namespace BellaLin.View
    Public Class AnalysisPanelViewModel
        Inherits PanelViewModel

        Public Sub New(p As DataPanel)
            MyBase.New(p)
        End Sub

        Public Overrides ReadOnly Property DashboardIsReadOnly As Boolean
            Get
                ' The global mode takes precedence: if the application is read-only, every
                ' dashboard is treated as read-only regardless of its own flag.
                Return GlobalViewModel.Singleton.IsReadOnly(Dashboard)
            End Get
        End Property

        ''' <summary>
        ''' Holds the last dependant-panel list that was handed out or compared against, so that
        ''' change notifications are only raised when the set of dependant panels actually differs.
        ''' </summary>
        Private _LastDependantPanels As IEnumerable(Of DataPanel)

        Public ReadOnly Property DependantPanels As IEnumerable(Of DataPanel)
            Get
                ' Returns the cached list, or builds one from Panel.DependantPanels through
                ' SetIfNull when nothing is cached yet.
                Return _LastDependantPanels.SetIfNull(Function() Panel.DependantPanels.ToList())
            End Get
        End Property

        Public Property FilteringPanels As IEnumerable(Of String)
            Get
                ' Yields the GUIDs of the dependant panels whose filters this panel does not
                ' ignore, which is the complement of the exception list.
                Return (From p As DataPanel In DependantPanels Where Not Panel.IsIgnoringFiltersFrom(p)).Select(Function(p) p.Guid)
            End Get
            Set(value As IEnumerable(Of String))
                ' Stores the exceptions rather than the selection: with dependants A, B and C,
                ' setting {A} leaves NotFilteringPanels = {B, C}. A null value is treated as
                ' empty, so it excludes every dependant panel.
                Panel.NotFilteringPanels = (From p In DependantPanels Select p.Guid).Except(value.EmptyIfNull).ToList()
                RaisePropertyChanged(NameOf(FilteringPanels))
                ' The exception flag is derived from NotFilteringPanels, so it has to be
                ' re-notified whenever the selection changes.
                RaisePropertyChanged(NameOf(ExistsAnyPanelException))
            End Set
        End Property

        Public ReadOnly Property ExistsAnyPanelException As Boolean
            Get
                ' Is true as soon as at least one dependant panel is excluded from filtering this
                ' panel.
                Return Not Panel.NotFilteringPanels.IsNullOrEmpty()
            End Get
        End Property

        Public Sub RaiseSheetPanelsMightHaveChanged()

            ' si el mapeo de hojas-vistas se ha modificado y estamos con un panel que depende de otros paneles
            ' hay que regenerar la lista de los paneles dependientes
            Dim lcdp = (Panel.DependantPanels).ToList()
            ' The comparison goes by content, so a rebuilt list holding the same panels does not
            ' replace the cache or fire notifications.
            If _LastDependantPanels Is Nothing OrElse Not lcdp.ContainsTheSame(_LastDependantPanels) Then
                _LastDependantPanels = lcdp
                RaisePropertyChanged(NameOf(DependantPanels))
                RaisePropertyChanged(NameOf(FilteringPanels))
                RaisePropertyChanged(NameOf(ExistsAnyPanelException))
            End If
        End Sub

        ''' <summary>
        ''' Write-back of a data input panel: the rows edited in the grid go to the panel's business
        ''' actions (DataPanel.AceptarCambiosAsync), or the edits are dropped (DescartarCambios).
        ''' </summary>
        Public ReadOnly Property AceptarCambiosCommand As New Comando(ValmeZo.Language.Literals.AcceptChanges, Async Sub() Await Panel.AceptarCambiosAsync(), Function() Panel.EsPanelDataInput)
        ''' <summary>
        ''' Shares the same data-input gate as the accept command, so both commands appear together
        ''' and only on input panels.
        ''' </summary>
        Public ReadOnly Property DescartarCambiosCommand As New Comando(ValmeZo.Language.Literals.DiscardChanges, Sub() Panel.DescartarCambios(), Function() Panel.EsPanelDataInput)

        Public ReadOnly Property PluginBarItems As IEnumerable(Of BarItem)
            Get
                ' Is null when no plugin is loaded, so the bar shows no extra items in that case.
                Return Application.Plugin?.GetPanelBarItems(Panel)
            End Get
        End Property

    End Class
End Namespace
