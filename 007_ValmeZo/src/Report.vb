' Keeps a report's sheets and one report-level filter set, and decides when the report's panels
' run their queries. Predicados holds all filters. Each filter is either applied to all sheets or
' scoped to a list of sheet Guids. That list is kept in step as sheets are added to or removed
' from the observable Sheets collection. Setting predicates, becoming visible, or a
' RequestUpdateEvent from Predicados all lead to ExecutePendingPanels. That call only acts once
' the report is both initialized and visible. Initialize must move sheet-level filters into
' Predicados and set the catalog before the sheets are initialized.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Linq.Expressions
Imports ValmeZo
Imports Sydadex.Sql

<Image(Images16.Report)>
Public Class Report
    Inherits ReportBase
    Implements IReport, ICommonReport
#Region " -- CONSTRUCTORES -- "
    Public Sub New()
        ' _Dashboard is still Nothing here, so ParameterDependent starts empty until the Dashboard
        ' setter fills it in.
        Predicados = New MultiPredicate With {.ParameterDependent = Me.Dashboard}
        _Sheets = New ObservableCollection(Of Sheet)
        NumHojasCreadas = 0
    End Sub

    Public Sub New(ByVal dashboard As Dashboard)
        Me.New()
        ' Dashboard is not assigned yet, so the CollectionChanged handler skips filter scoping for
        ' this default sheet.
        NewSheet() 'Creamos una hoja por defecto.
        Me.Dashboard = dashboard
        If Not dashboard.CatalogGuid.IsNullOrEmpty Then UpdateCatalogOnChildren()
        ' Set last, so that nothing the constructor triggers can execute panels before the report
        ' is ready.
        _IsInitialized = True
    End Sub

    Friend Overrides Sub Initialize(dashboard As Dashboard)
        Me.Dashboard = dashboard
        Me.Sheets.ForEach(Sub(sheet) MigrarFiltrosHoja(sheet))
        Me.Predicados.Catalog = dashboard.Catalogo 'Necesario hacerlo antes de Predicates.
        Me.Predicates = Me.Predicates 'Obligamos a setear para forzar refresco.
        NumHojasCreadas = Sheets.Count
        Me.InitializeSheets(dashboard.Catalogo)
        _IsInitialized = True
    End Sub

#Region " -- MIGRACION -- "
    ''' <summary>
    ''' Moves each filter a sheet owned into the report's filters and scopes it to that sheet's
    ''' Guid. ToList takes a snapshot, so the loop is not disturbed if Delete changes the sheet's
    ''' collection.
    ''' </summary>
    Private Sub MigrarFiltrosHoja(sheet As Sheet)
        For Each predicado In sheet.Predicados.Predicados.ToList
            predicado.Delete()
            predicado.SheetsFiltered = {sheet.Guid}
            Me.Predicados.Predicados.AddPredicate(predicado)
        Next
    End Sub
#End Region

#End Region

    Public ReadOnly Property Catalog As ICommonCatalog
        Get
            Return Dashboard?.Catalogo
        End Get
    End Property

    Private _Dashboard As Dashboard
    Public Overrides Property Dashboard As Dashboard
        Get
            Return _Dashboard
        End Get
        Set(value As Dashboard)
            ' Keeps the predicates' ParameterDependent pointing at the same dashboard as the
            ' report.
            _Dashboard = value
            Predicados.ParameterDependent = value
        End Set
    End Property

    Private Property ICommonReport_Dashboard As ICommonDashboard Implements ICommonReport.Dashboard
        Get
            Return Me.Dashboard
        End Get
        Set(value As ICommonDashboard)
        End Set
    End Property

#Region " NOMBRE DEL REPORTE "
    Public Overrides Property Name As String Implements ICommonReport.Name
#End Region

#Region " PREDICADOS SOBRE LA CONSULTA RENREVO "
    Public WithEvents Predicados As MultiPredicate

    ''' <summary>
    ''' Proxy para extraer o setear los filtros de este report. Undefined para migrar gradualmente.
    ''' </summary>
    Public Property Predicates As ISydadexConsulta Implements IReport.Predicates
        Get
            ' Always Nothing. Filters are read through ReportPredicates or Predicados instead.
            Return Nothing 'Undefined
        End Get
        Set(value As ISydadexConsulta)
            ' A Nothing value keeps the current Predicados unchanged.
            If value Is Nothing Then Exit Property
            ' Because Predicados is WithEvents, assigning it moves the RequestUpdateEvent handler
            ' to the new instance.
            Predicados = New MultiPredicate(value) With {.ParameterDependent = Me.Dashboard, .Catalog = Catalog}
        End Set
    End Property

    ''' <summary>
    ''' Implementación de la interfaz requerida.
    ''' </summary>
    Private Property ReportPredicates As IEnumerable(Of IQueryPredicateBase) Implements IReport.ReportPredicates
        Get
            Return Predicados.SubPredicates
        End Get
        Set(value As IEnumerable(Of IQueryPredicateBase))
            Predicados = New MultiPredicate(value) With {.ParameterDependent = Me.Dashboard, .Catalog = Catalog}
        End Set
    End Property

    Public Sub FijarPredicado(sql As String)
        ' The SQL text is parsed against the dashboard's catalog, or against Nothing if there is
        ' no dashboard. Its predicates are added to the report's filters, and a run is requested
        ' that only happens if the report can execute.
        Dim predicado As MultiPredicate = MultiPredicate.CreateFromExpression(sql.ToExpression(Me.Dashboard?.Catalogo))
        Predicados.Predicados.AddRange(predicado)
        ExecutePendingPanels()
    End Sub
#End Region

#Region " COLECCIÓN DE HOJAS "
    Private WithEvents _Sheets As ObservableCollection(Of Sheet)
    Public Property Sheets As ObservableCollection(Of Sheet) Implements IReport.Sheets
        Get
            Return _Sheets
        End Get
        Set(value As ObservableCollection(Of Sheet))
            ' Replacing the collection rebinds CollectionChanged, but the sheets already in the
            ' new collection get no filter scoping.
            _Sheets = value
        End Set
    End Property

    Private _IsVisible As Boolean
    Public Property IsVisible As Boolean Implements IReport.IsVisible
        Get
            Return _IsVisible
        End Get
        Set(value As Boolean)
            _IsVisible = value
            ' Only becoming visible triggers a run; hiding the report does nothing more.
            If value Then ExecutePendingPanels()
        End Set
    End Property
#End Region

    Private _IsInitialized As Boolean
    Public ReadOnly Property IsInitialized As Boolean
        Get
            Return _IsInitialized
        End Get
    End Property

#Region " PROPAGACIÓN DE FILTROS "
    Private Sub OnSheetsCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _Sheets.CollectionChanged
        ' Additions are scoped only when a dashboard is present, while removals are always
        ' processed. Replace, Move and Reset actions are ignored.
        If e.Action = NotifyCollectionChangedAction.Add AndAlso Me.Dashboard IsNot Nothing Then
            For Each sheet As Sheet In e.NewItems
                AddNewSheetPredicates(sheet)
            Next
        ElseIf e.Action = NotifyCollectionChangedAction.Remove Then
            For Each sheet As Sheet In e.OldItems
                RemoveOldSheetPredicates(sheet)
            Next
        End If
    End Sub

    Private Sub AddNewSheetPredicates(sheet As Sheet)
        If sheet.PredicatesThatAffectsMe.IsNotNullOrEmpty Then
            For Each predicado As PredicateBase In sheet.PredicatesThatAffectsMe
                ' Reuses an equivalent report filter when one exists, instead of adding a
                ' duplicate.
                Dim equivalente As PredicateBase = Predicados.Predicados.FindEquivalentPredicate(predicado)
                If equivalente Is Nothing Then
                    ' With no equivalent, a clone is added that is limited to this sheet alone.
                    Dim copia As PredicateBase = predicado.SydadexClone()
                    copia.SheetFilterMode = SheetFilterMode.SelectedSheets
                    copia.SheetsFiltered = {sheet.Guid}
                    Predicados.Predicados.AddPredicate(copia)
                ElseIf equivalente.SheetFilterMode <> SheetFilterMode.AllSheets AndAlso Not equivalente.SheetsFiltered.EmptyIfNull.Contains(sheet.Guid) Then
                    ' Example: an equivalent filter scoped to {A} becomes {A, B} when sheet B is
                    ' added. Filters in AllSheets mode already cover B and are left alone.
                    equivalente.SheetsFiltered = equivalente.SheetsFiltered.EmptyIfNull.Concat({sheet.Guid}).ToList
                End If
            Next
        End If
    End Sub

    Private Sub RemoveOldSheetPredicates(sheet As Sheet)
        If sheet.PredicatesThatAffectsMe.IsNotNullOrEmpty Then
            For Each predicado As PredicateBase In sheet.PredicatesThatAffectsMe
                ' Only filters that are in the report's set, scoped to selected sheets, and
                ' listing this sheet are touched.
                If Predicados.Predicados.Contains(predicado) AndAlso predicado.SheetFilterMode = SheetFilterMode.SelectedSheets AndAlso predicado.SheetsFiltered.EmptyIfNull.Contains(sheet.Guid) Then
                    predicado.SheetsFiltered = predicado.SheetsFiltered.Except({sheet.Guid}).ToList
                    ' Example: {A, B} minus B leaves {A}, and the filter is kept. {B} minus B
                    ' leaves nothing, so the filter is removed from the report.
                    If predicado.SheetsFiltered.IsNullOrEmpty Then
                        Predicados.Predicados.Remove(predicado)
                    End If
                End If
            Next
        End If
    End Sub

    Friend Sub UpdateCatalogOnChildren()
        ' The report's predicates get the current catalog first, and then each sheet updates its
        ' own children.
        Predicados.Catalog = Catalog
        Sheets.ForEach(Sub(sheet) sheet.UpdateCatalogOnChildren())
    End Sub

    Friend Sub ChangeRememberRenreVoSeed()
        ' A fresh Guid on every call, so the value differs after each forced execution.
        RememberRenreVoSeed = System.Guid.NewGuid
    End Sub

    ''' <summary>
    ''' Changes whenever the report must forget what its panels remembered of their RenreVo.
    ''' </summary>
    Public Property RememberRenreVoSeed As System.Guid

    ''' <summary>
    ''' The catalog parameters the queries of the report's panels use.
    ''' </summary>
    Public ReadOnly Property ParametersUsed As IEnumerable(Of Parameter)
        Get
            ' Sums up the parameters of every panel, treating a missing list as empty and listing
            ' each parameter once.
            Return Me.Panels.SelectMany(Function(p) p.ParametersUsed.EmptyIfNull).Distinct.ToList
        End Get
    End Property

    Friend Sub ForgetColumnExpresionsInformation()
        ' Gathers the query columns of every panel so that each one can drop its stored expression
        ' information.
        Dim columns As IEnumerable(Of SydadexQueryColumn) = Me.Panels.SelectMany(Function(p) p.Consulta?.Columns.Cast(Of SydadexQueryColumn)())
        For Each column In columns
            column.ForgetExpressionInformation()
        Next
    End Sub

    Public Sub ExecutePendingPanels()
        ' Also requires the dashboard to execute queries automatically. ForceExecutePendingPanels
        ' skips that check.
        If CanExecute() AndAlso Dashboard.ExecuteQueriesAutomatically Then ForceExecutePendingPanels()
    End Sub

    Friend Sub ForceExecutePendingPanels()
        ' Even a forced run needs the report to be initialized and visible.
        If CanExecute() Then
            ' The seed is renewed first, then parameters may be asked for, and only then are the
            ' pending panels executed.
            ChangeRememberRenreVoSeed()
            Me.Dashboard.RaisePreguntarParametrosSiDebe(Me)
            Me.Dashboard.ExecutePendingPanels(Me.Panels)
        End If
    End Sub

    Private Sub IReport_ExecutePendingPanels() Implements IReport.ExecutePendingPanels
        ' Callers through the interface always get the forced run, which ignores the
        ' automatic-execution setting.
        Me.ForceExecutePendingPanels()
    End Sub

    Private Function CanExecute() As Boolean
        Return Me.IsInitialized AndAlso Me.IsVisible
    End Function
#End Region

#Region " -- HOJAS -- "
    ''' <summary>
    ''' Lleva la cuenta de las hojas para establecer un nombre por defecto.
    ''' </summary>
    Private NumHojasCreadas As Integer

    ''' <summary>
    ''' Crea una hoja nueva sobre este reporte.
    ''' </summary>
    Private Function CreateSheet() As Sheet
        ' The counter is incremented before naming, so the first sheet gets 1. Initialize sets the
        ' counter to the loaded sheet count, so with 3 sheets loaded the next new sheet gets 4.
        NumHojasCreadas += 1
        Return New Sheet(Me) With {.Name = String.Format(Language.Literals.SheetParameter, NumHojasCreadas)}
    End Function

    ''' <summary>
    ''' Crea una nueva hoja en este reporte.
    ''' </summary>
    Public Function InsertNewSheet(index As Integer) As Sheet Implements IReport.InsertNewSheet
        Dim sheet As Sheet = CreateSheet()
        ' Inserting raises CollectionChanged, which scopes the report's filters to the new sheet.
        Sheets.Insert(index, sheet)
        Return sheet
    End Function
    Public Function NewSheet() As Sheet Implements IReport.NewSheet
        Dim sheet As Sheet = CreateSheet()
        Sheets.Add(sheet)
        Return sheet
    End Function

    Public ReadOnly Property VisibleSheet As Sheet
        Get
            ' Returns the first sheet marked visible, or Nothing if none is.
            Return Sheets.FirstOrDefault(Function(sheet) sheet.EsVisible)
        End Get
    End Property

    ''' <summary>
    ''' Implementación de la interfaz requerida.
    ''' </summary>
    Private Property CommonSheets As IEnumerable(Of ICommonSheet) Implements ICommonReport.CommonSheets
        Get
            Return Sheets
        End Get
        Set(value As IEnumerable(Of ICommonSheet))
            ' Each item is cast to Sheet and wrapped in a new collection. As with the Sheets
            ' setter, no Add events fire for these sheets.
            Sheets = New ObservableCollection(Of Sheet)(value.Cast(Of Sheet).EmptyIfNull)
        End Set
    End Property

    Public Function SheetGuids() As IEnumerable(Of String)
        Return Sheets.Select(Function(sheet) sheet.Guid).ToList
    End Function

    ''' <summary>
    ''' Devuelve todos los filtros activos de los páneles de datos que afecten a este report.
    ''' </summary>
    Public Iterator Function PropagatedFilters() As IEnumerable(Of PredicateBase)
        ' The whole report filter set is yielded as a single predicate, and only when it contains
        ' at least one filter.
        If Predicados.Predicados.Count > 0 Then
            Yield Predicados
        End If
        Dim sheet As Sheet = VisibleSheet
        If sheet IsNot Nothing Then
            ' Row selections are taken only from the panels of the visible sheet.
            For Each panel As DataPanel In sheet.Paneles
                For Each predicado As PredicateSelectedRow In panel.SelectionToPredicates()
                    Yield predicado
                Next
            Next
        End If
    End Function

    ''' <summary>
    ''' Devuelve todos los filtros que afecten a una query, es decir, que la query mediante la join sea válido.
    ''' </summary>
    Private Function PropagatedFilters(query As SydadexQuery) As IEnumerable(Of PredicateBase)
        ' Keeps only those filters that the query can join to.
        Return PropagatedFilters().Where(Function(p) query.EsCompatibleCon(p))
    End Function

    Friend Iterator Function FiltersFor(query As Query) As IEnumerable(Of String)
        Dim sheet As Sheet = query.Panel.Sheet
        ' Enabled report filters count only when they affect the query panel's sheet and are
        ' compatible with the query.
        Dim filtros As IEnumerable(Of PredicateBase) = Predicados.EnabledPredicates() _
            .Where(Function(predicate) sheet.IsAffectedBy(predicate) AndAlso query.EsCompatibleCon(predicate))
        ' With no filters nothing is yielded; otherwise exactly one string is yielded, joining all
        ' of them with And.
        If filtros.IsNullOrEmpty Then Return
        Yield TiposUnionFiltros.[And].ConcatFilters(filtros)
    End Function
#End Region

#Region " EVENTOS "
    Private Sub Predicados_SolicitudActualizarEvent(sender As Object, e As EventArgs) Handles Predicados.RequestUpdateEvent
        ' Updates from the filter set go through the gated ExecutePendingPanels, so they never
        ' force a run.
        Me.ExecutePendingPanels()
    End Sub
#End Region

#Region " DOCUMENTACIÓN "
    Public Overrides Function IsDocumented() As Boolean
        ' The report counts as documented if it has its own documentation or if any of its sheets
        ' is documented.
        If Documentation.IsNotNullOrEmpty Then Return True
        Return Sheets.Any(Function(sheet) sheet.IsDocumented)
    End Function

    Public Overloads Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        ' The sheets are the report's children in the documentation tree.
        Return Sheets
    End Function
#End Region
End Class
