' Models one sheet of a report: its data panels, the layout tree that arranges them, its
' predicates and its documentation text. The Layout is the source of the panel list. Assigning it
' rebuilds Paneles from the layout's data panels, and AddPanel adds a panel to both Paneles and a
' new layout leaf. The visible-panel list is cached and cleared whenever the panel list changes.
' Predicates and panel execution reach the Dashboard and catalog through Report, so most
' operations expect Report to be set. Initialize may run only once per instance.
Imports System.Collections.Generic
Imports System.Linq
Imports ValmeZo.Language
Imports Sydadex.Sql

Partial Public Class Sheet
    Implements ISheet

    Public Property Guid As String

    ''' <summary>
    ''' Called by the constructor, so every new sheet starts with its own identifier; other code in
    ''' the assembly can call it again to reissue one.
    ''' </summary>
    Friend Sub RefreshGuid()
        Me.Guid = CreateGuid(8)
    End Sub

    Private _PropagationMode As PropagationMode
    Public Property PropagationMode As PropagationMode Implements ISheet.PropagationMode
        Get
            ' A zero backing value means "unset", so the getter returns LeftToRight instead.
            ' Assigning 0 therefore restores the default.
            If _PropagationMode <> 0 Then
                Return _PropagationMode
            End If
            Return ValmeZo.PropagationMode.LeftToRight
        End Get
        Set(value As PropagationMode)
            _PropagationMode = value
        End Set
    End Property

    Public Property Image As IImageBytes Implements ISheet.Image

    Private _Layout As Layout
    Public Property Layout As Layout Implements ISheet.Layout
        Get
            Return Me._Layout
        End Get
        Set(value As Layout)
            Me._Layout = value
            ' Replacing the layout also replaces the contents of Paneles, clears the visible-panel
            ' cache and runs the report's pending panels.
            UpdatePanelsFromLayout()
        End Set
    End Property

    Public Event NameChanged()

    Private _Name As String
    Public Property Name As String
        Get
            Return Me._Name
        End Get
        Set(value As String)
            Me._Name = value
            ' Raised on every assignment, even when the value does not change.
            RaiseEvent NameChanged()
        End Set
    End Property

    Public Property EsVisible As Boolean Implements ISheet.IsVisible
    Public Event IsVisibleChanged()

    ''' <summary>
    ''' Starts as an empty MultiPredicate from the constructor and is replaced by the Predicates and
    ''' SheetPredicates setters.
    ''' </summary>
    Friend Predicados As MultiPredicate

    Public Property Predicates As Sql.ISydadexConsulta Implements ISheet.Predicates
        Get
            Return Nothing
        End Get
        Set(value As Sydadex.Sql.ISydadexConsulta)
            ' A Nothing assignment keeps the current predicates. ParameterDependent is Nothing
            ' while the sheet has no Report.
            If value IsNot Nothing Then
                Me.Predicados = New MultiPredicate(value) With {.ParameterDependent = Me.Dashboard}
            End If
        End Set
    End Property

    Private Property SheetPredicates As IEnumerable(Of IQueryPredicateBase) Implements ISheet.SheetPredicates
        Get
            Return Nothing
        End Get
        Set(value As IEnumerable(Of IQueryPredicateBase))
            ' Unlike the Predicates setter, this one has no Nothing check and always builds a new
            ' MultiPredicate.
            Me.Predicados = New MultiPredicate(value) With {.ParameterDependent = Me.Dashboard}
        End Set
    End Property

    ''' <summary>
    ''' A new sheet has its own Guid, no panels, an empty layout (the Layout setter rebuilds
    ''' Paneles from it, so Paneles exists first) and no predicates.
    ''' </summary>
    Public Sub New()
        RefreshGuid()
        _Paneles = New List(Of DataPanel)
        _Layout = New Layout
        Predicados = New MultiPredicate
    End Sub

    Public Sub New(ByVal r As Report)
        ' Me.New() runs first, so the Guid, panel list, layout and predicates exist before Report
        ' is assigned.
        Me.New()
        Me.Report = r
    End Sub

    Private _Paneles As List(Of DataPanel)
    Public Property Paneles As List(Of DataPanel)
        Get
            Return _Paneles
        End Get
        Set(value As List(Of DataPanel))
            _Paneles = value
        End Set
    End Property

    Private _VisiblePanels As IReadOnlyList(Of DataPanel)
    Public ReadOnly Property VisiblePanels As IReadOnlyList(Of DataPanel)
        Get
            ' The list is built lazily from the layout's visible panels. While testing, it is
            ' built only when the layout's DataPanels and Paneles satisfy TieneLoMismo. Whenever
            ' the cache is still Nothing, the getter returns Paneles instead.
            If _VisiblePanels Is Nothing AndAlso (Not CurrentDomain.IsTesting OrElse Me.Layout.DataPanels.TieneLoMismo(Paneles)) Then
                _VisiblePanels = Me.Layout?.VisibleDataPanels.ToList
            End If

            Return _VisiblePanels.IfIsNull(Paneles)
        End Get
    End Property
    Private ReadOnly Property ISheet_VisiblePanels As IEnumerable(Of IPanel) Implements ISheet.VisiblePanels
        Get
            Return VisiblePanels
        End Get
    End Property

    Public ReadOnly Property Dashboard As Dashboard
        Get
            Return Me.Report?.Dashboard
        End Get
    End Property

    Public Property Report As Report
    Private Property ISheet_Report As IReport Implements ISheet.Report
        Get
            Return Me.Report
        End Get
        Set(value As IReport)
            Throw New NotImplementedException()
        End Set
    End Property

    Private Property ISheet_Panels As IEnumerable(Of IPanel) Implements ISheet.Panels
        Get
            Return Paneles
        End Get
        Set(value As IEnumerable(Of IPanel))
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' Flattens the requests of each panel, in the order of Paneles.
    ''' </summary>
    Public ReadOnly Property RenreVoRequests As IEnumerable(Of ExecutionAction)
        Get
            Return Me.Paneles.SelectMany(Function(p) p.RenreVoRequests)
        End Get
    End Property
    Public Property Documentation As String Implements ISheet.Documentation

    Private Initialized As Boolean

    Public Function NuevoPanel() As DataPanel
        Dim panel As New DataPanel(Me)

        AddPanel(panel)

        Return panel
    End Function

    Public Function NuevoPanel(ByVal sql As String) As DataPanel
        Dim panel As DataPanel = NuevoPanel()
        ' Dereferences Dashboard directly, so the sheet must already belong to a Report that has a
        ' Dashboard.
        panel.Consulta = New Query(Me.Dashboard.Catalogo, sql)
        Return panel
    End Function

    Public Function Copiar() As Sheet
        Return Report.CopySheet(Me)
    End Function

    Friend Sub Initialize(catalog As ICommonCatalog, parentReport As IReport)
        ' Initialize may run only once; a second call throws.
        If Initialized Then
            Throw New SydadexException($"The {Literals.Sheet} parameter has already been initialized")
        End If

        ' CType fails if parentReport is an IReport that is not a Report. Panels are initialized
        ' from the layout's DataPanels rather than from Paneles.
        Me.Report = CType(parentReport, Report)
        For Each p In Me.Layout.DataPanels
            p.Initialize(Me, catalog)
        Next

        Me.Initialized = True
    End Sub

    Friend Sub UpdateCatalogOnChildren()
        ' The catalog becomes Nothing when the sheet has no Report.
        Me.Predicados.Catalog = Me.Report?.Catalog
    End Sub

    Public Sub ClearSelection()
        Dim tieneSeleccion = False
        ' Clears the selection of every panel, then has the report run pending panels; Report must
        ' be set.
        For Each p In Paneles
            tieneSeleccion = tieneSeleccion OrElse p.TieneSeleccion
            p.ClearSelection()
        Next

        Me.Report.ExecutePendingPanels()
    End Sub

    Public Sub ClearCachedVisiblePanels()
        ' Dropping the cache makes the next VisiblePanels read rebuild it from the layout.
        _VisiblePanels = Nothing
    End Sub

    Public Sub ImportPanel(panel As DataPanel)
        ' The panel is added before its Sheet is pointed at this sheet.
        AddPanel(panel)
        panel.Sheet = Me
    End Sub

    Friend Sub AddPanel(panel As DataPanel)
        Paneles.Add(panel)
        ' A null Items is treated as empty. The panel is appended as a Terminal leaf and Items is
        ' replaced with a new list. Example: with two existing items, Items ends with three, the
        ' last wrapping this panel.
        Me.Layout.Items = Me.Layout.Items.EmptyIfNull.ConcatOne(New Layout With {.DataPanel = panel, .Orientation = LayoutOrientation.Terminal}).ToList
        ClearCachedVisiblePanels()
    End Sub

    Friend Sub RemovePanel(ByVal panel As DataPanel)
        ' Does nothing for a panel not on this sheet. Only Paneles and the cache change; the
        ' layout is left as it is.
        If Not Paneles.Contains(panel) Then Exit Sub

        Paneles.Remove(panel)
        ClearCachedVisiblePanels()
    End Sub

    Friend Function CanBeVisibleAtSameTime(panel1 As DataPanel, panel2 As DataPanel) As Boolean
        ' Returns False when either panel is not on this sheet; otherwise the layout decides.
        If Not Paneles.Contains(panel1) OrElse Not Paneles.Contains(panel2) Then
            Return False
        End If

        Return Me.Layout.CanBeVisibleAtSameTime(panel1, panel2)
    End Function

    Public Sub ExecutePendingPanels()
        If Report IsNot Nothing Then
            Report.ExecutePendingPanels()
        End If
    End Sub

    Public Sub UpdatePanelsFromLayout()
        ' Clears and refills the existing list instead of replacing it, so code holding the list
        ' sees the update. ToList takes a snapshot of the layout's panels before copying.
        Paneles.Clear()
        ClearCachedVisiblePanels()
        For Each Panel In Me.Layout.DataPanels.ToList
            Paneles.Add(Panel)
        Next
        ExecutePendingPanels()
    End Sub

    Friend PredicatesThatAffectsMe As IEnumerable(Of PredicateBase)

    Public Sub Eliminar()
        ' Does nothing when the report no longer lists this sheet. The predicates that affect it
        ' are captured with ToList before the removal, so they remain available afterwards.
        If Me.Report.Sheets.Contains(Me) Then
            Me.PredicatesThatAffectsMe = Me.Report.PredicatesThatAffects(Me).ToList
            Me.Report.Sheets.Remove(Me)
        End If
    End Sub

    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' Counts as documented only when the text is neither Nothing nor empty.
        Return Documentation.IsNotNullOrEmpty
    End Function

    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Documentation
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Me.Documentation = text
    End Sub

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        Return Me.Report
    End Function

    Public ReadOnly Property ExcelReplicationPanel As DataPanel
        Get
            ' Only the first panel is checked: the result is Nothing for an empty sheet or when
            ' the first panel is not flagged.
            Dim panel = Paneles.FirstOrDefault
            If panel IsNot Nothing AndAlso panel.IsExcelReplicationPanel Then
                Return panel
            End If
            Return Nothing
        End Get
    End Property

End Class
