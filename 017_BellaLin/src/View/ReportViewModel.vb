' View model that exposes a report model to the UI: its display name, path, visibility, filter
' predicates and read-only state, plus commands that act on its panels and sheets. Sheet
' operations first change the report's own sheet list or sheet objects, then ask the attached
' ReportDisposition, if any, to add or remove the matching sheet views. SheetViewOf also goes
' through that disposition, so it returns Nothing until one is assigned. The selected sheet view
' controls whether a new query can be created and how many predicates are counted as visible, so
' its setter re-raises both.
Imports ValmeZo.Language
Imports ValmeZo.Model
Imports Sydadex.Sql
Imports ValmeZo
Imports ValmeZo.Exportar
Imports ValmeZo.Simulacion
Imports ValmeZo.Tablas
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.Reports
Imports DevExpress.Xpf.Bars
Imports System.Timers
Imports DorsaVel.Recursos
Imports DevExpress.Xpf.Docking
Imports DevExpress.XtraPrinting
Imports System.ComponentModel
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Xpf.Spreadsheet

Namespace BellaLin.View

    Public Class ReportViewModel
        Inherits Common.Model.ViewModelBase(Of IReport)

        Private _SelectedPanelView As PanelView

        Public Property SelectedPanelView As PanelView
            Get
                Return _SelectedPanelView
            End Get
            Set
                _SelectedPanelView = Value
                RaisePropertyChanged()
                ' SelectedPanelViewModel has no setter of its own and is derived from the panel
                ' view, so bindings to it are notified here.
                RaisePropertyChanged("SelectedPanelViewModel")
            End Set
        End Property

        Public ReadOnly Property SelectedPanelViewModel As PanelViewModel
            Get
                ' Returns the selected panel view's DataContext, or Nothing when no panel view is
                ' selected.
                Return SelectedPanelView?.DataContext
            End Get
        End Property

        Private _SelectedSheetView As SheetView
        Public Property SelectedSheetView As SheetView
            Get
                Return _SelectedSheetView
            End Get
            Set(sheetView As SheetView)
                _SelectedSheetView = sheetView
                RaisePropertyChanged()
                ' VisiblePredicatesCount and NewQueryCommand's CanExecute both depend on the
                ' selected sheet, so they must be refreshed whenever it changes.
                RaisePropertyChanged("VisiblePredicatesCount")
                NewQueryCommand.RaiseCanExecuteChanged()
            End Set
        End Property

        Private _ReportDisposition As ReportDisposition
        ''' <summary>
        ''' No change notification is raised. The sheet methods below read this with null checks and
        ''' skip the view-side step while it is Nothing.
        ''' </summary>
        Public Property ReportDisposition As ReportDisposition
            Get
                Return _ReportDisposition
            End Get
            Set(Value As ReportDisposition)
                _ReportDisposition = Value
            End Set
        End Property

        Public ReadOnly Property Name As String
            Get
                ' An unnamed report shows the localized placeholder instead of an empty string.
                If Report.Name.IsNullOrEmpty Then Return Literals.NewReport
                Return Report.Name
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                ' AllParents is reversed, its first element after reversing is dropped and the
                ' report is appended. For example, if AllParents yields Folder then Root,
                ' reversing gives Root, Folder; skipping one leaves Folder, and the result is
                ' "Folder/ReportName".
                Return (Report.AllParents.Reverse.Skip(1).Concat({Report})).Select(Function(item) Common.Documentables.Name(item)).Join("/")
            End Get
        End Property

        Public Property IsVisible As Boolean
            Get
                Return Report.IsVisible
            End Get
            Set(value As Boolean)
                Report.IsVisible = value
                RaisePropertyChanged()
            End Set
        End Property

        Public ReadOnly Property Predicates As MultiPredicate
            Get
                Return Report.Predicados
            End Get
        End Property


        Public ReadOnly Property VisiblePredicatesCount As Integer
            Get
                ' When Predicates or its list is Nothing, the null-propagated value is Nothing and
                ' If(..., False) turns it into False, so 0 is returned. An empty list also returns
                ' 0.
                If Not If(Predicates?.Predicados.IsNotNullOrEmpty, False) Then Return 0
                ' Counts only the predicates whose AppliesTo accepts the selected sheet. With no
                ' sheet selected, Nothing is passed to AppliesTo.
                Return Predicates.Predicados.Where(Function(p) p.AppliesTo(SelectedSheetView?.Sheet)).Count
            End Get
        End Property


        Public ReadOnly Property IsReadOnly As Boolean
            Get
                ' Read-only state is decided per dashboard by the global view model, and most
                ' command guards in this class test it.
                Return GlobalViewModel.Singleton.IsReadOnly(Dashboard)
            End Get
        End Property

        Public ReadOnly Property Dashboard As Dashboard
            Get
                Return Report.Dashboard
            End Get
        End Property

        Public ReadOnly Property Report As Common.Report
            Get
                Return Model
            End Get
        End Property

        Public Sub New(report As Report, wc As WindowContent)
            MyBase.New(report)
        End Sub

        Friend Sub ExecuteAll()
            ' The sheet view is told about the update before the report runs all of its queries.
            SelectedSheetView?.NotifyReportUpdateRequested()
            Report.ExecuteAll()
        End Sub


        Friend Sub RaisePropertyChangedHierarchically()
            ' Passing Nothing signals that every property changed, so all bindings on this view
            ' model re-read their values.
            RaisePropertyChanged(Nothing)
            SelectedSheetView?.NotifyPropertiesLinkedToReportMayHaveChanged()
        End Sub

        ''' <summary>
        ''' These five commands are re-evaluated together when the base class asks for a command
        ''' refresh.
        ''' </summary>
        Protected Overrides Sub RaiseCommandsCanExecuteChanged()
            Me.NewQueryCommand.RaiseCanExecuteChanged()
            DuplicateSheetCommand.RaiseCanExecuteChanged()
            InsertNewSheetCommand.RaiseCanExecuteChanged()
            SheetPropertiesCommand.RaiseCanExecuteChanged()
            RemoveSheetCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' Enabled only with a selected sheet view on a dashboard that is not read-only. NewPanel
        ''' relies on this guard because it dereferences SelectedSheetView without a check.
        ''' </summary>
        Private _NewQueryCommand As New Comando(Sub() NewPanel, Function() SelectedSheetView IsNot Nothing AndAlso Not IsReadOnly)

        Public ReadOnly Property NewQueryCommand As Comando
            Get
                Return _NewQueryCommand
            End Get
        End Property


        Public Sub NewPanel()
            SelectedSheetView.NuevoPanel()
        End Sub

        Public Property PropertiesCommand As New Comando(Literals.Properties, Sub() ShowProperties, Function() Not IsReadOnly)

        Friend Sub ShowProperties()
            ' Refreshes only if the properties dialog returns True. The disposition is then told
            ' that fonts may have changed.
            If PanelReportProperties.Show(Report) Then
                RaisePropertyChanged(Nothing)
                ReportDisposition?.OnReportFontPropertiesMightHaveChanged()
            End If
        End Sub

        ''' <summary>
        ''' Created with Nothing as its CanExecute and with its own icon.
        ''' </summary>
        Public Property DeleteCommand As New Comando(Literals.Delete, AddressOf Delete, Nothing) With {.Icono = BitmapImage("/Resources/img/16x16/delete2.png")}

        Private Sub Delete()
        End Sub


        ' SHEET & PANELS
        Private _InsertNewSheetCommand As New Comando(Sub(src) InsertNewSheetView(src), Function() Not IsReadOnly)

        Public ReadOnly Property InsertNewSheetCommand As Comando
            Get
                Return _InsertNewSheetCommand
            End Get
        End Property


        Private _DuplicateSheetCommand As New Comando(Sub(src) DuplicateSheetView(src), Function() Not IsReadOnly)

        Public ReadOnly Property DuplicateSheetCommand As Comando
            Get
                Return _DuplicateSheetCommand
            End Get
        End Property


        Private _SheetEditDocumentationCommand As New Comando(Sub(src) SheetViewEditDocumentation(src), Function() Not IsReadOnly)

        Public ReadOnly Property SheetEditDocumentationCommand As Comando
            Get
                Return _SheetEditDocumentationCommand
            End Get
        End Property


        ''' <summary>
        ''' Unlike the other sheet commands, CanExecute takes the sheet view passed as the
        ''' parameter. It is enabled only when that view exists and its sheet is documented, not
        ''' based on read-only state.
        ''' </summary>
        Private _SheetOpenDocumentationCommand As New Comando(Sub(src) SheetViewOpenDocumentation(src), Function(sheetView As SheetView) sheetView IsNot Nothing AndAlso sheetView.Sheet.IsDocumented)

        Public ReadOnly Property SheetOpenDocumentationCommand As Comando
            Get
                Return _SheetOpenDocumentationCommand
            End Get
        End Property

        Private _SheetPropertiesCommand As New Comando(Sub(src) SheetViewProperties(src), Function() Not IsReadOnly)

        Public ReadOnly Property SheetPropertiesCommand As Comando
            Get
                Return _SheetPropertiesCommand
            End Get
        End Property

        Private Sub SheetViewProperties(sheetView As SheetView)
            SheetProperties(sheetView.Sheet)
        End Sub

        Private _SheetShowQueryHistoryCommand As New Comando(Sub(src) SheetShowQueryHistory(src), Function() Not IsReadOnly)

        Public ReadOnly Property SheetShowQueryHistoryCommand As Comando
            Get
                Return _SheetShowQueryHistoryCommand
            End Get
        End Property

        Public Sub SheetProperties(sheet As Sheet)
            ' After the sheet properties dialog is confirmed, the sheet's view model reloads from
            ' the model so that the view shows the edited values. This step is skipped when no
            ' view exists for the sheet.
            If VentanaBase.MostrarVentana(New PanelPropiedadesHoja(sheet)) Then
                Dim sheetView = SheetViewOf(sheet)
                If sheetView IsNot Nothing Then DirectCast(sheetView.DataContext, IViewModel).LoadModel()
            End If
        End Sub

        Public Sub SheetShowQueryHistory(sheetView As SheetView)
            PanelExecutionHistory.Show(sheetView.Sheet.RenreVoRequests)
        End Sub

        Private Sub SheetViewOpenDocumentation(sheetView As SheetView)
            sheetView.Sheet.OpenDocumentation()
        End Sub

        Private Sub SheetViewEditDocumentation(sheetView As SheetView)
            sheetView.Sheet.EditDocumentation
        End Sub


        Private _RemoveSheetCommand As New Comando(Sub(src) RemoveSheetView(src), Function() Not IsReadOnly)

        Public ReadOnly Property RemoveSheetCommand As Comando
            Get
                Return _RemoveSheetCommand
            End Get
        End Property

        Private Sub InsertNewSheetView(sheetViewFrom As SheetView)
            InsertNewSheet(sheetViewFrom.Sheet)
        End Sub

        Public Sub InsertNewSheet(sheetFrom As Common.Sheet)
            ' The new sheet goes right after sheetFrom. With sheets A, B, C and sheetFrom B (index
            ' 1), it is inserted at index 2. If sheetFrom is not in the list, IndexOf gives -1 and
            ' the sheet goes first.
            Dim sheet = Report.InsertNewSheet(Report.Sheets.IndexOf(sheetFrom) + 1)
            ReportDisposition?.InsertNewSheet(sheet, SheetViewOf(sheetFrom))
        End Sub

        Public Sub AddSheet(sheet As Common.Sheet)
            ' The current last sheet's view is captured before the add, so the disposition places
            ' the new view after it. With no sheets, LastOrDefault is Nothing.
            Dim sheetView = SheetViewOf(Me.Report.Sheets.LastOrDefault)
            sheet.Report = Me.Report
            Me.Report.Sheets.Add(sheet)
            ReportDisposition?.InsertSheet(sheet, sheetView)
        End Sub

        Public Sub InsertSheet(sheet As Common.Sheet, indexSheet As Common.Sheet)
            ' The owning report is set before the sheet joins the list. As in InsertNewSheet, an
            ' indexSheet that is not found leads to insertion at index 0.
            sheet.Report = Me.Report
            Me.Report.Sheets.Insert(Me.Report.Sheets.IndexOf(indexSheet) + 1, sheet)
            ReportDisposition?.InsertSheet(sheet, SheetViewOf(indexSheet))
        End Sub

        Private Sub DuplicateSheetView(sheetView As SheetView)
            DuplicateSheet(sheetView.Sheet)
        End Sub

        Public Sub DuplicateSheet(sheet As Common.Sheet)
            Dim sheetView = SheetViewOf(sheet)
            ' The current layout is saved first, so the copy carries the on-screen layout.
            sheetView?.GuardarLayout()
            Dim nuevaHoja = sheet.Copiar
            ' The copy is handed to the disposition to be placed after the original sheet's view.
            ReportDisposition?.InsertSheet(nuevaHoja, SheetViewOf(sheet))
        End Sub

        Private Sub RemoveSheetView(sheetView As SheetView)
            RemoveSheet(sheetView.Sheet)
        End Sub

        Public Sub RemoveSheetWithoutConfirmation(sheet As Common.Sheet)
            Dim sheetView = SheetViewOf(sheet)
            ' The view is looked up and its layout saved before Eliminar. This requires a view to
            ' exist, and that view is later passed to the disposition for removal.
            sheetView.GuardarLayout()
            sheet.Eliminar()
            ReportDisposition?.RemoveSheet(sheetView)
        End Sub

        Public Sub RemoveSheet(sheet As Common.Sheet)
            ' Nothing is removed unless the user confirms.
            If UserInteraction.Question(Literals.AskEnsureWantDeleteThisSheet) Then RemoveSheetWithoutConfirmation(sheet)
        End Sub


        Public Function SheetViewOf(sheet As Common.Sheet) As SheetView
            ' Returns Nothing when no disposition is attached.
            Return ReportDisposition?.SheetViewOf(sheet)
        End Function

        Public Sub SaveLayout()
            ' This call has no null check, so a disposition must be assigned before it runs.
            ReportDisposition.SaveLayouts
        End Sub

        Public Overrides Function ToString() As String
            ' Uses Name, so an unnamed report prints as the localized placeholder.
            Return Name
        End Function
    End Class

End Namespace
