Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

''' <summary>
''' Representa una de las hojas posibles en el dashboard
''' </summary>
Partial Public Class Sheet
    Implements ISheet

    Public Property Guid As String Implements ISheet.Guid

    Friend Sub RefreshGuid()
        Guid = Maths.CreateGuid(8)
    End Sub

    Public Property PropagationMode As PropagationMode Implements ISheet.PropagationMode
        Get
            ' Zero means unset and reads as LeftToRight, so assigning zero restores the
            ' default.
            If _PropagationMode <> 0 Then
                Return _PropagationMode
            End If
            Return Models.PropagationMode.LeftToRight
        End Get
        Set(value As PropagationMode)
            _PropagationMode = value
        End Set
    End Property

    Public Property Image As IImageBytes Implements ISheet.Image

    Public Property Layout As Layout Implements ISheet.Layout
        Get
            Return _Layout
        End Get
        Set(value As Layout)
            _Layout = value
            ' Assigning a layout immediately rebuilds Paneles from it. If the sheet already
            ' has a report, pending panels are executed too. Neither the layout nor Paneles
            ' may be Nothing here.
            UpdatePanelsFromLayout()
        End Set
    End Property

    Public Event NameChanged()

    Public Property Nombre As String Implements ISheet.Name
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            ' Raised on every assignment, even when the value is unchanged.
            RaiseEvent NameChanged()
        End Set
    End Property

    Private Property IsVisible As Boolean Implements ISheet.IsVisible
        Get
            Return __IsVisible
        End Get
        Set(value As Boolean)
            __IsVisible = value
        End Set
    End Property

    Public Event IsVisibleChanged()

    Public Property Predicates As ISydadexConsulta Implements ISheet.Predicates
        Get
            Return Nothing
        End Get
        Set(value As ISydadexConsulta)
            ' Nothing is ignored and the current Predicados are kept.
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
            ' ParameterDependent is Nothing while no report is attached, because Dashboard
            ' depends on Report.
            Me.Predicados = New MultiPredicate(value) With {.ParameterDependent = Me.Dashboard}
        End Set
    End Property

    ''' <summary>
    ''' Crea una nueva <see cref="Sheet"/> asociada al <paramref name="r"/> en 
    ''' el que se crea.
    ''' </summary>
    ''' <param name="r"></param>
    Public Sub New(r As Report)
        Me.New()
        Me.Report = r
    End Sub

    Public Property Paneles As List(Of DataPanel)
        Set(value As List(Of DataPanel))
            _Paneles = value
        End Set
        Get
            Return _Paneles
        End Get
    End Property

    ''' <summary>
    ''' El <see cref="Dashboard"/> en el que se define la Hoja.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property Dashboard As Dashboard
        Get
            ' Nothing until the sheet is attached to a report.
            Return Me.Report?.Dashboard
        End Get
    End Property


    Public Property Report As Report
        Get
            Return _Report
        End Get
        Set
            _Report = Value
        End Set
    End Property

    Private Property ICommonSheet_Report As ICommonReport Implements ICommonSheet.Report
        Get
            Return Me.Report
        End Get
        Set(value As ICommonReport)
            Throw New NotImplementedException
        End Set
    End Property

    Private Property ICommonSheet_Panels As IEnumerable(Of ICommonPanel) Implements ICommonSheet.Panels
        Get
            Return Me.Paneles
        End Get
        Set(value As IEnumerable(Of ICommonPanel))
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property RenreVoRequests As IEnumerable(Of RenreVoExecutionRequest) Implements PredicateContainer.RenreVoRequests
        Get
            ' Lazy: panels are read each time the sequence is enumerated.
            Return Me.Paneles.SelectMany(Function(p) p.RenreVoRequests)
        End Get
    End Property

    Public Property Documentation As String Implements ISheet.Documentation

    ''' <summary>
    ''' Creates a new <see cref="DataPanel"/> in this <see cref="Sheet"/>.
    ''' </summary>
    ''' <returns></returns>
    Public Function NuevoPanel() As DataPanel Implements ICommonSheet.NewPanel
        ' The panel is added to Paneles only, not to Layout.DataPanels. The next
        ' UpdatePanelsFromLayout drops it.
        Dim resul As New DataPanel(Me)
        Paneles.Add(resul)
        Return resul
    End Function

    ''' <summary>
    ''' Agrega un <see cref="DataPanel"/> usando la sentencia <paramref name="sql"/> en plano.
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <returns></returns>
    Public Function NuevoPanel(sql As String) As DataPanel
        Dim resul = Me.NuevoPanel
        ' La consulta ejecutable
        resul.Consulta = New SydadexQuery(Me.Dashboard.Catalogo, sql)
        Return resul
    End Function

    ''' <summary>
    ''' Makes and returns a copy of this <see cref="Sheet"/> with a new name and all
    ''' contained <see cref="Paneles"/>.
    ''' </summary>
    ''' <returns></returns>
    Public Function Copiar() As Sheet
        Return Me.Report.CopySheet(Me)
    End Function

    ''' <summary>
    ''' Initializes the Sheet and all its containing <see cref="Paneles"/> with the <paramref name="catalog"/>.
    ''' </summary>
    ''' <param name="catalog"></param>
    ''' <param name="report">The <see cref="Report"/> to be set as <see cref="Report"/>.</param>
    Friend Sub Initialize(catalog As ICommonCatalog, report As IReport)
        ' A sheet can be initialized once; a second call throws an SydadexException naming the
        ' sheet.
        If Me.Initialized Then
            Throw New SydadexException(String.Format(Literals.TheSheetParameterHasAlreadyBeenInitialized, Me.Nombre))
        End If
        ' The cast throws if the IReport is not a Report. The report is set before the panels
        ' are initialized so they can reach it. If a panel throws, Initialized stays False
        ' while Report has already been replaced.
        Me.Report = CType(report, Report)
        ' Initializes the layout's panels, not Paneles.
        For Each dp In Me.Layout.DataPanels
            dp.Initialize(Me, catalog)
        Next
        Me.Initialized = True
    End Sub

    ''' <summary>
    ''' Updates the related <see cref="ICommonCatalog"/> on all <see cref="Paneles">.
    ''' </summary>
    Friend Sub UpdateCatalogOnChildren()
        ' The catalog becomes Nothing when no report is attached. Predicados must already
        ' exist.
        Me.Predicados.Catalog = Me.Report?.Catalog
        Me.Paneles.ForEach(Sub(p) p.UpdateCatalog)
    End Sub

    ''' <summary>
    ''' Clears the selection on all <see cref="Paneles"/> and
    ''' executes on the <see cref="Report"/> all pending <see cref="DataPanel"/>s.
    ''' </summary>
    Public Sub ClearSelection()
        Dim tieneSeleccion As Boolean = False
        For Each p In Me.Paneles
            tieneSeleccion = tieneSeleccion OrElse p.TieneSeleccion
            ' Runs on every panel; OrElse only skips reading TieneSeleccion.
            p.ClearSelection()
        Next
        ' Executes pending panels once, after all selections are cleared. Requires an attached
        ' report.
        Me.Report.ExecutePendingPanels
    End Sub

    ''' <summary>
    ''' Refreshes the <see cref="Paneles"/> based on <see cref="Layout"/>.
    ''' </summary>
    Public Sub UpdatePanelsFromLayout()
        ' The existing list is cleared rather than replaced, so code holding a reference to
        ' Paneles sees the rebuilt contents. ToList takes a snapshot of the layout's panels
        ' first.
        Paneles.Clear
        For Each panel In Layout.DataPanels.ToList
            Paneles.Add(panel)
        Next
        ' The layout can be assigned before the sheet is attached to a report; execution is
        ' skipped in that case.
        If Report IsNot Nothing Then
            Report.ExecutePendingPanels
        End If
    End Sub


    ''' <summary>
    ''' Removes this <see cref="Sheet"/> from the related <see cref="Report"/>.
    ''' </summary>
    Public Sub Eliminar()
        If Me.Report.Sheets.Contains(Me) Then
            ' Captured while the sheet is still in Report.Sheets. When the sheet is not
            ' contained, nothing changes and the previous value is kept.
            Me.PredicatesThatAffectsMe = Me.Report.PredicatesThatAffects(Me).ToList
            Me.Report.Sheets.Remove(Me)
        End If
    End Sub

    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' An empty string counts as undocumented.
        Return Me.Documentation.IsNotNullOrEmpty
    End Function

    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Me.Documentation
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Me.Documentation = text
    End Sub

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        ' Nothing while the sheet has no report.
        Return Me.Report
    End Function
End Class
