' Backs the main window by mirroring the App's open project and process status. For the view
' chosen in the user configuration, it exposes the grid items and columns and the file preview,
' and it offers the ribbon and grid commands. Changes come in through events: App.Clon property
' changes, the project's InstructionsChanged, ExternalyModified and ProjectFilesChanged events,
' window activation and tab switches. They go out as RaisePropertyChanged notices and
' RaiseCanExecuteChanged calls, so bound controls re-read the computed properties. A project
' switch runs through the Project setter, which asks CanCloseProject first, then unhooks and
' clears the old project and hooks the new one. Files open through the AbrirFichero overloads,
' which switch to the SQL editor view before handing the file to CodeView.
Imports Sydadex.Etl.View
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports Alternet.Editor
Imports Alternet.Editor.Wpf
Imports ValmeZo
Imports ValmeZo.Model
Imports DralaZa
Imports Sydadex.Etl.Model
Imports Sydadex.Sql
Imports Sydadex.Etl.View.Paneles
Imports System.Text
Imports DorsaVel
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Bars

Namespace Sydadex.Etl.View
Public Class MainViewModel
    Inherits ValmeZo.Model.NotifyPropertyChanged

    ''' <summary>
    ''' Window this model drives. It is read for the selected tab, the code view and the preview
    ''' editor, and hooked for its Activated, SelectedTabChanged and Loaded events.
    ''' </summary>
    Friend ReadOnly MainWindow As MainWindow

    Public ReadOnly Property Title As String
        Get
            ' The window title is the project folder's name while a project is open, and a fixed
            ' fallback string otherwise.
            If Project IsNot Nothing Then Return Project.Carpeta.Name
            Return "TelviZo"
        End Get
    End Property

    Public ReadOnly Property TabSeleccionado As TabBase
        Get
            ' Not cached: each read asks the window, so the
            ' RaisePropertyChanged("TabSeleccionado") in OnSelectedTabChanged is what makes
            ' bindings pick up a new tab.
            Return MainWindow.TabSeleccionado
        End Get
    End Property

    ''' <summary>
    ''' Set by the project's ExternalyModified event and reset on the next window activation. The
    ''' warning is therefore shown once per burst of external changes, at the moment the user
    ''' returns to the window.
    ''' </summary>
    Dim IsProjectModifiedExternaly As Boolean
    ''' <summary>
    ''' File whose text is currently in the preview editor. ChangePreviewInstruction compares
    ''' SelectedFile against it to avoid reading the same file again, then stores SelectedFile here.
    ''' </summary>
    Dim PreviewFile As FileInfo

    Public ReadOnly Property TabViewModel As TabViewModelBase
        Get
            ' DataContext of the selected tab, or Nothing when no tab is selected.
            Return TabSeleccionado?.DataContext
        End Get
    End Property

    Public ReadOnly Property SqlViewModel As FileSQLViewModel
        Get
            Return TryCast(TabViewModel, FileSQLViewModel)
        End Get
    End Property

    Function TextEditorSeleccionado() As FileEditorBase
        ' Both conditions are needed because a file editor tab can stay selected while another
        ' view is shown. In that case no editor counts as selected, so CursorPosition is blank and
        ' EditorNotNothing is disabled.
        If TypeOf TabSeleccionado Is FileEditorBase AndAlso SelectedView = AvailableViews.SQLEditor Then
            Return DirectCast(TabSeleccionado, FileEditorBase)
        Else
            Return Nothing
        End If
    End Function

    Public ReadOnly Property CursorPosition() As String
        Get
            Dim sel = TextEditorSeleccionado?.Editor
            If sel IsNot Nothing Then
                Dim row = sel.Position.Y + 1
                Dim column = sel.Position.X + 1
                Return String.Format(ValmeZo.Language.Literals.LineParameterColumnParameter, row, column)
            Else
                Return String.Empty
            End If
        End Get
    End Property


    Public Property ProcessName As String
        Get
            ' The value lives on App, not here. The setter raises the change itself, and
            ' OnAppPropertyChanged raises it again when App reports a change with no property
            ' name.
            Return App.ProcessName
        End Get
        Set(value As String)
            App.ProcessName = value
            RaisePropertyChanged("ProcessName")
        End Set
    End Property

    Public Property ProcessProgress As Double
        Get
            Return App.ProcessProgress
        End Get
        Set(value As Double)
            App.ProcessProgress = value
            RaisePropertyChanged("ProcessProgress")
        End Set
    End Property

    ''' <summary>
    ''' Starts True so the backstage view is open at launch. The Project setter closes it once a new
    ''' project has been switched in.
    ''' </summary>
    Dim _IsBackStageViewOpen As Boolean = True
    Public Property IsBackStageViewOpen As Boolean
        Get
            Return _IsBackStageViewOpen
        End Get
        Set(value As Boolean)
            _IsBackStageViewOpen = value
            RaisePropertyChanged("IsBackStageViewOpen")
        End Set
    End Property

    ''' <summary>
    ''' Backstage panel index. The constructor sets it to 1 when recent files exist; otherwise it
    ''' stays 0.
    ''' </summary>
    Dim _IndexPanelArchivoAbierto As Integer
    Public Property IndexPanelArchivoAbierto As Integer
        Get
            Return _IndexPanelArchivoAbierto
        End Get
        Set(value As Integer)
            _IndexPanelArchivoAbierto = value
            RaisePropertyChanged("IndexPanelArchivoAbierto")
        End Set
    End Property

    Public ReadOnly Property ProjectLocation As IDirectoryLocation
        Get
            Return Project?.Carpeta.ToDirectoryLocation
        End Get
    End Property

    ''' <summary>
    ''' WithEvents lets the Handles clause on _Project_ProjectFilesChanged follow whichever project
    ''' is assigned here, with no AddHandler or RemoveHandler calls.
    ''' </summary>
    Private WithEvents _Project As Proyecto
    Public Property Project As Proyecto
        Get
            Return _Project
        End Get
        Set(value As Proyecto)
            ' The switch happens only if the current project may be closed; CanCloseProject also
            ' saves the user properties and, on a crash, writes backups. The old value is captured
            ' first because OnProjectChanged needs it to unhook and clear that project.
            If CanCloseProject() Then
                Dim oldProject As Proyecto = _Project
                _Project = value
                OnProjectChanged(oldProject)
                IsBackStageViewOpen = False
            Else
                'Si el usuario ha decidido no salir del proyecto,restablezco el valor
                If App.Proyecto IsNot Project Then App.Proyecto = Project
            End If
            ' Runs whether or not the switch happened, so the grid items and Schemas are re-read
            ' in both cases.
            ProjectFilesChanged()
        End Set
    End Property

    Public ReadOnly Property EngineContext As EngineContext
        Get
            ' Each read creates a new context from the project, or gives Nothing with no project.
            ' CurrentConnection and OpenProjectProperties raise its change so bindings fetch a new
            ' one.
            Return Project?.CreateEngineContext()
        End Get
    End Property

    Public Property CurrentConnection As IDataSource
        Get
            Return Project?.CurrentConnection
        End Get
        Set(value As IDataSource)
            ' With no project, the assignment is ignored and no change is raised.
            If Project IsNot Nothing Then
                Project.CurrentConnection = value
                RaisePropertyChanged("CurrentConnection")
                RaisePropertyChanged("EngineContext")
            End If
        End Set
    End Property

    Public Property MaxRows As Integer?
        Get
            ' The getter reads MaxRowsEfectivo, while the setter writes MaxRows and saves the
            ' project at once with TrySave.
            Return Project?.MaxRowsEfectivo
        End Get
        Set(value As Integer?)
            Project.MaxRows = value
            Project.TrySave()
            RaisePropertyChanged("MaxRows")
        End Set
    End Property

    Public Property SelectedView As AvailableViews.AvailableView
        Get
            ' Kept in the user configuration rather than in a field, so the chosen view is stored
            ' with the user properties.
            Return (Configuration.SelectedView)
        End Get
        Set(value As AvailableViews.AvailableView)
            ' IsNot compares references, so the notices go out only when a different AvailableView
            ' object is assigned. Every property derived from the view is re-announced, and
            ' DiagramProject is raised only on switching to the diagram.
            If SelectedView IsNot value Then
                Configuration.SelectedView = value
                RaisePropertyChanged("SelectedView")
                RaisePropertyChanged("AreCommonViewsVisible")
                RaisePropertyChanged("GridItems")
                RaisePropertyChanged("GridColumns")
                RaisePropertyChanged("ControlType")
                RaisePropertyChanged("PreviewLocation")
                RaisePropertyChanged("CursorPosition")
                NewTempFileCommand.RaiseCanExecuteChanged()
                If SelectedView = AvailableViews.ProjectDiagram Then RaisePropertyChanged("DiagramProject")
            End If
        End Set
    End Property

    Public ReadOnly Property DiagramProject As Proyecto
        Get
            Return Project
        End Get
    End Property

    Public ReadOnly Property AreCommonViewsVisible As Boolean
        Get
            ' True for every view except the SQL editor and the project diagram.
            Return Not {AvailableViews.SQLEditor, AvailableViews.ProjectDiagram}.Contains(SelectedView)
        End Get
    End Property

    Public ReadOnly Property ControlType As ControlType
        Get
            ' Only the Sources view uses a tree. Every other view reports Grid, including views
            ' for which GridColumns is Nothing.
            If SelectedView = AvailableViews.Sources Then
                Return View.ControlType.TreeView
            Else
                Return View.ControlType.Grid
            End If
        End Get
    End Property

    ''' <summary>
    ''' The columns of the grid for the selected view, from the user's configuration (kept with the user properties, so
    ''' the order, sort and visibility the user sets come back); Nothing for the views without grid.
    ''' </summary>
    Public ReadOnly Property GridColumns As GridColumnCollectionBase
        Get
            Select Case SelectedView
                Case AvailableViews.Tables : Return Configuration.TableColumns
                Case AvailableViews.Procedures : Return Configuration.ProcedureColumns
                Case AvailableViews.Others : Return Configuration.OtherColumns
                Case AvailableViews.Files : Return Configuration.FileColumns
                Case AvailableViews.Jobs : Return Configuration.JobColumns
            End Select
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GridItems As IEnumerable(Of Object)
        Get
            ' Nothing with no project, and also for any view not handled below.
            If Project Is Nothing Then
                Return Nothing
            ElseIf SelectedView = AvailableViews.Files Then
                Return Project?.SydadexFiles
            ElseIf SelectedView = AvailableViews.Jobs Then
                ' Job files are found by scanning the project folder and all its subfolders on
                ' every read, so the list matches the disk at the moment the grid asks.
                Return Project.Carpeta.GetFilesAllDirectories(FileExtensions.job.Pattern)
            Else
                Select Case SelectedView
                    Case AvailableViews.Tables
                        ' Tables, views and virtual views are joined as TableOrViewStatementInfo
                        ' and reduced by NameInvariant, so a name present in more than one list
                        ' appears once.
                        Return CType(Project.Tablas, IEnumerable(Of TableOrViewStatementInfo)).Concat(Project.Vistas).Concat(Project.VirtualViews).Distinct(Function(p) p.NameInvariant)
                    Case AvailableViews.Procedures
                        Return Project.Procedimientos.Cast(Of StatementInfo).Concat(Project.Funciones).Distinct(Function(p) p.NameInvariant)
                    Case AvailableViews.Others
                        ' Only top-level items (HasParent False) are listed. The ?. makes the
                        ' whole result Nothing when Databases is Nothing.
                        Return Project.Databases?.Concat(Project.Esquemas).Concat(Project.Loads).Where(Function(ins) Not ins.HasParent).Distinct(Function(p) p.NameInvariant)
                End Select
            End If
            Return Nothing
        End Get
    End Property

    Public Property PreviewLocation As PreviewLocation
        Get
            ' Stored in the user configuration. The setter refreshes the preview because
            ' ChangePreviewInstruction loads no new text while the location is None.
            Return Configuration.PreviewLocation
        End Get
        Set(value As PreviewLocation)
            Configuration.PreviewLocation = value
            ChangePreviewInstruction()
            RaisePropertyChanged("PreviewLocation")
        End Set
    End Property

    Public ReadOnly Property PreviewTitle As String
        Get
            If SelectedFile IsNot Nothing AndAlso SelectedFile.ExistsNow Then
                Return SelectedFile.Name
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PreviewFileName As String
        Get
            ' PreviewTitle equals SelectedFile.Name whenever ExistsNow holds. This property
            ' therefore gives the name only when Exists is True but ExistsNow is not, so the title
            ' and the file name are never both set.
            If SelectedFile IsNot Nothing AndAlso SelectedFile.Exists AndAlso SelectedFile.Name <> PreviewTitle Then
                Return SelectedFile.Name
            Else
                Return Nothing
            End If
        End Get
    End Property

    Dim _SelectedFile As FileInfo
    Public Property SelectedFile As FileInfo
        Get
            Return _SelectedFile
        End Get
        Set(value As FileInfo)
            ' The current SelectedItem is kept only while it refers to the same file. Choosing a
            ' different file directly clears the backing field, and no SelectedItem notice is
            ' raised for that.
            If Not FileInfoFromItem(_SelectedItem).IsSameFile(value) Then _SelectedItem = Nothing
            _SelectedFile = value
            ' The preview refresh reads SelectedFile, so it must run after the field is set.
            ChangePreviewInstruction()
            RaisePropertyChanged("SelectedFile")
        End Set
    End Property

    ''' <summary>
    ''' Maps a grid item to a file: a SydadexFile gives its own file, a StatementInfo gives the file
    ''' that contains it, a FileInfo is returned as is, and anything else gives Nothing.
    ''' </summary>
    Public Shared Function FileInfoFromItem(item As Object) As FileInfo
        If TypeOf item Is SydadexFile Then Return CType(item, SydadexFile).FileInfo
        If TypeOf item Is StatementInfo Then Return CType(item, StatementInfo).SydadexFile.FileInfo
        If TypeOf item Is FileInfo Then Return item
        Return Nothing
    End Function

    ''' <summary>
    ''' Only StatementInfo items carry a position. Files and other items give Nothing, so the
    ''' preview is not scrolled for them.
    ''' </summary>
    Public Shared Function LocationFromItem(item As Object) As TextPosition
        If TypeOf item Is StatementInfo Then Return CType(item, StatementInfo).TextPosition
        Return Nothing
    End Function

    Dim _SelectedItem As Object
    Public Property SelectedItem As Object
        Get
            Return _SelectedItem
        End Get
        Set(value As Object)
            ' The field is set first so that the SelectedFile setter finds the same file and keeps
            ' the item. ChangePreviewInstruction, which runs from that setter, then reads the new
            ' item's position.
            _SelectedItem = value
            SelectedFile = FileInfoFromItem(value)
            RaisePropertyChanged("SelectedItem")
        End Set
    End Property

    Public ReadOnly Property Reports As IEnumerable(Of EtlReport)
        Get
            Return Project?.Reports
        End Get
    End Property

    Public ReadOnly Property Configuration As AppConfiguration
        Get
            ' Shared through the application's user properties, which CanCloseProject saves.
            Return [Application].UserProperties.Configuration
        End Get
    End Property

    Public ReadOnly Property IsProceduresViewVisible As Boolean
        Get
            ' With no project, this flag and the three below are True; with a project, the project
            ' decides each one.
            Return Project Is Nothing OrElse Project.IsProceduresViewVisible
        End Get
    End Property

    Public ReadOnly Property IsSourceViewVisible As Boolean
        Get
            Return Project Is Nothing OrElse Project.IsSourceViewVisible
        End Get
    End Property

    Public ReadOnly Property IsOthersViewVisible As Boolean
        Get
            Return Project Is Nothing OrElse Project.IsOthersViewVisible
        End Get
    End Property

    Public ReadOnly Property IsJobViewVisible As Boolean
        Get
            Return Project Is Nothing OrElse Project.IsJobViewVisible
        End Get
    End Property

    Private ReadOnly Property CodeView As CodeView
        Get
            Return MainWindow.CodeView
        End Get
    End Property

    Public Property App As App

    Public Sub New(app As App, mw As MainWindow)
        Me.App = app
        MainWindow = mw

        ' Recent files make the backstage open on its second panel.
        If [Application].UserProperties.RecentFiles.Count > 0 Then IndexPanelArchivoAbierto = 1
        ' Subscribes to App.Clon rather than App itself. OnAppPropertyChanged forwards those
        ' changes under the same names.
        AddHandler Me.App.Clon.PropertyChanged, AddressOf OnAppPropertyChanged
        AddHandler mw.Activated, AddressOf OnWindowActivated
        AddHandler mw.SelectedTabChanged, AddressOf OnSelectedTabChanged
        ' Runs after every handler is attached.
        HandleStartParameters()
    End Sub

    Private Sub HandleStartParameters()
        Dim args = Environment.GetCommandLineArgs
        ' Only the last command-line argument is examined, and only if it ends with ".etlproj"
        ' (String.EndsWith is case-sensitive here). The project opened is the folder that contains
        ' that file.
        If args.Last.EndsWith(".etlproj") Then
            Try
                Dim projectFile = args.Last.ToFileInfo()
                App.AbrirProyecto(projectFile.Directory)
            Catch ex As Exception
                ' A failure is reported to the user, and startup continues.
                UserInteraction.Box(String.Format(ValmeZo.Language.Literals.CouldNotOpenProjectColonParameterBetweenQuotes, args.Last), ex)
            End Try
        End If
    End Sub

    Private Sub OnAppPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' An empty or null name means anything may have changed, so the project is resynced from
        ' App.Proyecto and the process status is re-raised. The resync goes through the Project
        ' setter and its close checks. A named change is forwarded under the same name, so
        ' bindings update only for names this model shares with App.
        If e.PropertyName.IsNullOrEmpty Then
            ' The reference check avoids running the setter, with its CanCloseProject and cleanup,
            ' when the project is already the same.
            If _Project IsNot App.Proyecto Then
                Project = App.Proyecto
            End If
            RaisePropertyChanged("ProcessName")
            RaisePropertyChanged("ProcessProgress")
        Else
            RaisePropertyChanged(e.PropertyName)
        End If
    End Sub

    Private Sub OnProjectChanged(oldProject As Proyecto)
        ' The old project is unhooked before its resources are cleared, so its later events no
        ' longer reach this model.
        If oldProject IsNot Nothing Then
            RemoveHandler oldProject.InstructionsChanged, AddressOf OnInstructionsChanged
            RemoveHandler oldProject.ExternalyModified, AddressOf OnProjectExternalyModified
            oldProject.ClearResources()
        End If
        RaisePropertyChanged("Project")
        RaisePropertyChanged("ProjectLocation")
        RaisePropertyChanged("CurrentConnection")
        RaisePropertyChanged("Title")
        RaisePropertyChanged("Reports")
        RaisePropertyChanged("MaxRows")
        RaiseVisibleViewsChanged()
        ' These commands' CanExecute depends on Project, and WPF re-queries them only when told
        ' to.
        OpenFileCommand.RaiseCanExecuteChanged()
        DeployProjectCommand.RaiseCanExecuteChanged()
        NewTempFileCommand.RaiseCanExecuteChanged()
        PropertiesCommand.RaiseCanExecuteChanged()
        CloseProjectCommand.RaiseCanExecuteChanged()
        ExportSourcesToCsvCommand.RaiseCanExecuteChanged()
        ChangeMaxRowsCommand.RaiseCanExecuteChanged()
        OpenTableSizesCommand.RaiseCanExecuteChanged()
        OpenActiveTransactionsCommand.RaiseCanExecuteChanged()


        If Project IsNot Nothing Then
            AddHandler Project.InstructionsChanged, AddressOf OnInstructionsChanged
            AddHandler Project.ExternalyModified, AddressOf OnProjectExternalyModified
            ' Assigning through the property raises CurrentConnection and EngineContext. With no
            ' environment, the connection becomes Nothing.
            CurrentConnection = Project.Environment?.DefaultConnection
            ' Opening backups is deferred until the window is loaded if it is not loaded yet.
            OpenBackupFilesIfMainWindowIsLoaded()
            ' Started on a thread-pool thread and not awaited, so the project switch finishes
            ' without waiting for the check.
            Task.Run(AddressOf Project.CheckTablesUsedByCatalogs)
        Else
            ' With no project, the diagram binding is told to re-read. With a project,
            ' SelectedView raises DiagramProject only when switching to the diagram.
            RaisePropertyChanged("DiagramProject")
        End If

    End Sub

    Private Sub OpenBackupFilesIfMainWindowIsLoaded()
        If MainWindow.IsLoaded Then
            OpenBackupFiles()
            Return
        End If

        ' One-shot: the handler removes itself before opening the backups, so a later Loaded event
        ' does not reopen them.
        AddHandler MainWindow.Loaded, AddressOf OpenBackUpFileWhenMainWindowLoaded
    End Sub

    Private Sub OpenBackUpFileWhenMainWindowLoaded(sender As Object, e As RoutedEventArgs)
        RemoveHandler MainWindow.Loaded, AddressOf OpenBackUpFileWhenMainWindowLoaded
        OpenBackupFiles()
    End Sub

    ''' <summary>
    ''' Instruction changes alter the statements behind the Tables, Procedures and Others grids.
    ''' </summary>
    Private Sub OnInstructionsChanged(sender As Proyecto, e As EventArgs)
        RaisePropertyChanged("GridItems")
    End Sub

    Private Sub OnProjectExternalyModified(sender As Object, e As EventArgs)
        IsProjectModifiedExternaly = True
    End Sub

    ''' <summary>
    ''' Shows the external-change warning at most once, then clears the flag so later activations
    ''' stay quiet.
    ''' </summary>
    Private Sub OnWindowActivated(sender As Object, e As EventArgs)
        If Me.IsProjectModifiedExternaly Then
            IsProjectModifiedExternaly = False
            UserInteraction.Box(ValmeZo.Language.Literals.TheProjectHasBeenModifiedByExternalApplicationAtThisTimeIsRecommendedCloseAndReopenProject)
        End If
    End Sub

    Private Sub OnSelectedTabChanged(newSelected As TabBase, oldSelected As TabBase)
        ' The cursor handler moves from the old editor tab to the new one, so only the selected
        ' editor updates CursorPosition.
        If oldSelected IsNot Nothing AndAlso TypeOf oldSelected Is FileEditorBase Then
            RemoveHandler CType(oldSelected, FileEditorBase).CursorMovido, AddressOf OnTabSeleccionadoCursorMovido
        End If
        ' TextEditorSeleccionado also requires the SQL editor view, so a file tab selected while
        ' another view is shown gets no handler.
        If newSelected IsNot Nothing AndAlso TextEditorSeleccionado() IsNot Nothing Then
            AddHandler TextEditorSeleccionado().CursorMovido, AddressOf OnTabSeleccionadoCursorMovido
        End If

        ' Refreshes CursorPosition at once for the new tab, or blanks it when no editor is
        ' selected.
        OnTabSeleccionadoCursorMovido()
        RaisePropertyChanged("TabSeleccionado")
        RaisePropertyChanged("TabViewModel")
        RaisePropertyChanged("SqlViewModel")
        EditorNotNothing.RaiseCanExecuteChanged()
        CerrarFicheroCommand.RaiseCanExecuteChanged()

    End Sub

    Private Sub OnTabSeleccionadoCursorMovido()
        RaisePropertyChanged("CursorPosition")
    End Sub

    Private Sub ChangePreviewInstruction()
        ' No file, or a file that no longer exists, clears the preview text.
        If SelectedFile Is Nothing OrElse Not SelectedFile.Exists Then
            MainWindow.EditorPreview.Text = Nothing
            RaisePreviewFileChanged()
        Else
            ' Reading the file is skipped when the same file is already loaded or when
            ' PreviewLocation is None. Picking another statement in the same file therefore does
            ' not reread it.
            If Not PreviewFile.IsSameFile(SelectedFile) And Me.PreviewLocation <> Etl.PreviewLocation.None Then
                MainWindow.EditorPreview.Text = SelectedFile.ReadAllText
                MainWindow.EditorPreview.UpdateLayout()
                RaisePreviewFileChanged()
            End If
        End If

        ' Runs whether or not the text was reloaded, so selecting a statement scrolls the preview
        ' to its line.
        Dim location = LocationFromItem(SelectedItem)
        If location IsNot Nothing Then
            MainWindow.EditorPreview.GoToLine(location.LineNumber)
        End If

        ' Recorded in every case, Nothing included, as the baseline for the next comparison.
        PreviewFile = SelectedFile
    End Sub

    Private Sub RaisePreviewFileChanged()
        RaisePropertyChanged("PreviewFileName")
        RaisePropertyChanged("PreviewTitle")
    End Sub


    Private Sub RaiseVisibleViewsChanged()
        RaisePropertyChanged("IsProceduresViewVisible")
        RaisePropertyChanged("IsSourceViewVisible")
        RaisePropertyChanged("IsOthersViewVisible")
        RaisePropertyChanged("IsJobViewVisible")
    End Sub

    Public Shared ReadOnly Property DisabledCommand As Comando

    ''' <summary>
    ''' Each command pairs an action with a CanExecute function. The function is re-queried only
    ''' when RaiseCanExecuteChanged is called, which OnProjectChanged, SelectedView and
    ''' OnSelectedTabChanged do for several of these commands.
    ''' </summary>
    Public Property DeployProjectCommand As Comando = New Comando(Sub() Project.Deploy(Project.DefaultExecutionOptions()), Function() Project IsNot Nothing)
    ''' <summary>
    ''' Enabled only with a project open and the SQL editor or Jobs view selected; SelectedView
    ''' re-queries it.
    ''' </summary>
    Public Property NewTempFileCommand As Comando = New Comando(Sub() NuevoFicheroTemporal(), Function() Project IsNot Nothing AndAlso {AvailableViews.SQLEditor, AvailableViews.Jobs}.Contains(SelectedView))
    Public Property NewJobFileCommand As Comando = New Comando(AddressOf NewJobFile, Function() Project IsNot Nothing AndAlso {AvailableViews.SQLEditor, AvailableViews.Jobs}.Contains(SelectedView))
    Public Property PropertiesCommand As Comando = New Comando(AddressOf OpenProjectProperties, Function() Project IsNot Nothing)
    Public Property ManageCustomReportsCommand As Comando = New Comando(Sub()
                                                                            If PanelReportsManagement.Show(Project) Then RaisePropertyChanged("Reports")
                                                                        End Sub, Function() Project IsNot Nothing)
    Public Property CloseProjectCommand As Comando = New Comando(AddressOf Close, Function() Project IsNot Nothing)
    ''' <summary>
    ''' Has no action. It exists only so bound controls can enable on whether an editor is selected.
    ''' </summary>
    Public Property EditorNotNothing As Comando = New Comando(Sub()
                                                              End Sub, Function() TextEditorSeleccionado() IsNot Nothing)
    Public Property OpenFileCommand As Comando = New Comando(AddressOf OpenFile, Function() Project IsNot Nothing)
    Public Property OpenFileDialogCommand As Comando = New Comando(AddressOf OpenFileDialog, Function() Project IsNot Nothing)
    Public Property GuardarTodoCommand As Comando = New Comando(AddressOf GuardarTodo, Function() AlgunFicheroModificado())
    Public Property CerrarFicheroCommand As Comando = New Comando(Sub() TabSeleccionado.Cerrar(), Function() TabSeleccionado IsNot Nothing)
    ''' <summary>
    ''' The command parameter is the new row limit, and assigning MaxRows saves the project.
    ''' </summary>
    Public Property ChangeMaxRowsCommand As Comando = New Comando(Sub(number As Integer) MaxRows = number, Function() Project IsNot Nothing)
    ''' <summary>
    ''' These three commands receive the grid event args as their parameter. Together they open
    ''' double-clicked rows and fill the row context menu.
    ''' </summary>
    Public Property OnTableViewRowDoubleClickCommand As Comando = New Comando(AddressOf OnTableViewRowDoubleClick)
    Public Property OnTableViewMouseLeftButtonUpCommand As Comando = New Comando(AddressOf OnTableViewMouseLeftButtonUp)
    Public Property OnTableViewShowGridMenuCommand As Comando = New Comando(AddressOf OnTableViewShowGridMenu)
    Public Property OpenTaskScheduleCommand As Comando = New Comando(Sub() HelpOptions.OpenTaskScheduler())
    Public Property ExportSourcesToCsvCommand As Comando = New Comando(AddressOf ExportSourcesToCsv, Function() Project IsNot Nothing)
    ''' <summary>
    ''' The CanExecute function takes the report parameter too, so the command is disabled when no
    ''' report is given.
    ''' </summary>
    Public Property OpenReportCommand As Comando = New Comando(AddressOf OpenReport, Function(report As EtlReport) Project IsNot Nothing AndAlso report IsNot Nothing)
    Public Property OpenTableSizesCommand As Comando = New Comando(AddressOf OpenTableSizes, Function() Project IsNot Nothing)
    Public Property OpenActiveTransactionsCommand As Comando = New Comando(AddressOf OpenActiveTransactions, Function() Project IsNot Nothing)


    Private Sub OpenFile(file As FileInfo)
        If file IsNot Nothing Then
            AbrirFichero(file)
        End If
    End Sub

    Friend Shared ReadOnly EtlExtensions As IEnumerable(Of FileExtensions) = {FileExtensions.EtlFiles} ' the files of an ETL project (sql, job, md, api...), as one filter of the file dialogs
    Private Sub OpenFileDialog()
        Dim opt = New OpenFileDialogOptions()
        opt.Extensions = MainViewModel.EtlExtensions
        opt.DefaultExtension = FileExtensions.job
        ' Several files may be chosen, and each is opened in turn through the AbrirFichero
        ' overload that does no checks.
        opt.IsMultiselect = True
        Dim dialog = DorsaVel.OpenFileDialog.CreateNew(opt)

        If dialog.ShowDialog Then
            For Each selectedPath In dialog.FileNames.Select(Function(FileName) FileName)
                AbrirFichero(New FileInfo(selectedPath))
            Next
        End If

    End Sub

    Friend Function AlgunFicheroModificado() As Boolean
        Return CodeView.AlgunFicheroModificado()
    End Function


    Friend Sub GuardarTodo()
        MainWindow.CodeView.GuardarTodo()
    End Sub

    Public Sub SelectSQLEditor()
        SelectedView = AvailableViews.SQLEditor
    End Sub

    Private Sub OpenBackupFiles()
        ' Restorable backups are the hidden files with the backup extension anywhere under the
        ' project folder. Files for which UnFormat against the temporary-file pattern gives empty
        ' come first, because descending order on a Boolean puts True first. Shorter names then
        ' come before longer ones, with name order breaking ties.
        Dim modifiedFiles = Project.Carpeta.GetFilesAllDirectories(FileViewModel.BackupFileExtension.Pattern).
            Where(Function(file) file.Hidden).
            OrderByDescending(Function(file) file.Name.UnFormat(ValmeZo.Language.Literals.TemporaryParameter, True).IsNullOrEmpty).
            ThenBy(Function(file) file.Name.Length).
            ThenBy(Function(file) file.Name).
            ToList

        If Not modifiedFiles.IsNullOrEmpty Then
            For Each file In modifiedFiles
                ' Opened through the overload that does no checks, so every backup found is
                ' opened.
                AbrirFichero(file)
            Next

            ' Each backup's original is its own name minus the last extension, in the same folder;
            ' a backup of Load.sql maps back to Load.sql beside it. Only originals that still
            ' exist are reported, as paths relative to the project folder.
            Dim oldFiles = modifiedFiles.
                Select(Function(f) New With {f, .actual = f.Directory.Combine(f.NameWithoutExtension)}).
                Where(Function(a) a.actual.Exists).
            Select(
                Function(a) Project.Carpeta.TraversalRelativePath(a.actual))

            ' Backups without an existing original are opened but left out of the message.
            If oldFiles.Count <> 0 Then UserInteraction.Box(String.Format(ValmeZo.Language.Literals.TheFollowingFilesHaveBeenRestoredColonParameter, String.Join(vbNewLine, oldFiles)))
        End If
    End Sub

    ''' <summary>
    ''' Does no existence or content checks. The view switches to the SQL editor first so the opened
    ''' file is visible.
    ''' </summary>
    Friend Sub AbrirFichero(fi As FileInfo)
        SelectSQLEditor()
        CodeView.AbrirFichero(fi)
    End Sub

    Friend Sub AbrirFichero(fi As FileInfo, numLinea As Integer?)
        ' This overload alone checks the file first, and it does nothing when the check fails.
        If SePuedeAbrirFichero(fi) Then
            SelectSQLEditor()
            CodeView.AbrirFichero(fi, numLinea)
        End If
    End Sub

    ''' <summary>
    ''' Does no checks and passes the optional line number on to the code view.
    ''' </summary>
    Friend Sub AbrirFichero(sydadexFile As SydadexFile, numLinea As Integer?)
        SelectSQLEditor()
        CodeView.AbrirFichero(sydadexFile, numLinea)
    End Sub


    Private Function SePuedeAbrirFichero(fi As FileInfo) As Boolean
        If fi Is Nothing Then Return False

        If Not fi.ExistsNow() Then
            UserInteraction.Box(ValmeZo.Language.Literals.TheFileNoLongerExists)
            Return False
        End If

        ' Fewer than 30 characters counted by NotNormalCharsCount lets the file open; 30 or more
        ' shows a message and refuses. The whole file is read into memory for this test.
        If fi.ReadAllText.NotNormalCharsCount < 30 Then Return True
        UserInteraction.Box(ValmeZo.Language.Literals.ThisFileTypeCannotBeEditedWithSydadexEtl)
        Return False
    End Function

    Friend Sub NuevoFicheroTemporal()
        ' Nothing binds to the one-argument FileInfo overload, which skips the checks and hands
        ' Nothing to CodeView.
        AbrirFichero(Nothing)
    End Sub

    Friend Sub NewJobFile()
        Dim job = DorsaVel.Paneles.PanelNewJob.SelectJobType()
        ' The user chose no job type, so nothing is created.
        If job Is Nothing Then Return
        CodeView.NewJob(job)
    End Sub


    Friend Function CanCloseProject() As Boolean
        ' User properties are saved first, even when there is no project or the close is later
        ' refused.
        [Application].UserProperties.Save()

        If Project Is Nothing Then Return True
        ' During a crash, closing always succeeds: every open file view model writes a backup. The
        ' message appears whenever at least one file view model was open.
        If SydadexApplication.Current.IsCrashing Then
            Dim oneModified As Boolean = False
            For Each fe In CodeView.ViewModels(Of FileViewModel)
                fe.SaveBackup()
                oneModified = True
            Next
            If oneModified Then UserInteraction.Box(ValmeZo.Language.Literals.ATemporaryCopyOfTheModifiedFilesHasBeenSavedCanRecoverFilesNextTimeOpenThisProject)
        Else
            ' Normally any open editor that refuses to close cancels the whole switch. Otherwise,
            ' each file view model with no FileInfo saves a backup if one is pending.
            If CodeView.EditoresAbiertos.Any(Function(fe) Not fe.SePuedeCerrar) Then Return False
            For Each fvm In CodeView.ViewModels(Of FileViewModel)
                If fvm.FileInfo Is Nothing Then
                    fvm.SaveBackupIfPending()
                End If
            Next
        End If
        Return True
    End Function

    Private Sub OpenProjectProperties()
        ' Refreshes happen only when the dialog returns True: project files, engine context, row
        ' limit and view flags. If the current view is now hidden, the Tables view is selected.
        If PanelProyecto.ShowDialog(Project) Then
            Project.RaiseProjectFilesChanged()
            RaisePropertyChanged("EngineContext")
            RaisePropertyChanged("MaxRows")
            RaiseVisibleViewsChanged()

            If SelectedView.IsVisible(Project) = False Then
                SelectedView = AvailableViews.Tables
            End If
        End If
    End Sub

    Private Sub ExportSourcesToCsv()
        Dim opt = New SaveFileDialogOptions()
        opt.DefaultExtension = FileExtensions.Csv
        opt.Extensions = {FileExtensions.Csv}
        opt.DefaultFileName = ValmeZo.Language.Literals.Sources
        Dim csvFile = SaveFileDialog.SelectFile(opt)
        ' A cancelled dialog returns before anything is built or written.
        If csvFile Is Nothing Then Return

        Dim sb As New StringBuilder
        sb.AppendLine("SourceTableName;FileName")
        For Each sourceName In Project.Origenes.OrderBy(Function(s) s)
            For Each sydadexFile In Project.GetFilesWithReferenceTo(sourceName)
                sb.AppendLine($"{sourceName};{sydadexFile}")
            Next
        Next

        csvFile.WriteText(sb.ToString())
        csvFile.Start()
    End Sub

    Private Sub OpenReport(report As EtlReport)
        If report Is Nothing Then Return
        ' CheckAndNotifyActiveEnvironment yields Nothing with no project, and If treats that as
        ' False, so nothing opens.
        If Project?.CheckAndNotifyActiveEnvironment Then
            PanelReport.Show(report, Project.DefaultExecutionOptions())
        End If
    End Sub

    Private Sub OpenTableSizes()
        If Project?.CheckAndNotifyActiveEnvironment Then
            PanelTableSizes.Show(Project.DefaultExecutionOptions())
        End If
    End Sub

    Private Sub OpenActiveTransactions()
        If Project?.CheckAndNotifyActiveEnvironment Then
            PanelActiveTransactions.Show(Project.DefaultExecutionOptions())
        End If
    End Sub

    Private Sub Close()
        ' Closing is done through App.Proyecto rather than the Project property.
        App.Proyecto = Nothing
    End Sub

    Private Sub _Project_ProjectFilesChanged(sender As Object, e As EventArgs) Handles _Project.ProjectFilesChanged
        ' Marshalled to the window's dispatcher thread before the notices are raised.
        MainWindow.Dispatcher.Invoke(AddressOf Me.ProjectFilesChanged)
    End Sub

    Public Sub ProjectFilesChanged()
        RaisePropertyChanged("GridItems")
        ' Schemas is built from the project's schemas, so a change to the project files can change
        ' it too.
        RaisePropertyChanged("Schemas")
    End Sub

    ''' <summary>
    ''' Set by a row double-click and consumed by the next left-button release, so the row opens on
    ''' release; every release resets it.
    ''' </summary>
    Dim IsRowDoubleClick As Boolean
    Private Sub OnTableViewRowDoubleClick(e As RowDoubleClickEventArgs)
        Me.IsRowDoubleClick = True
    End Sub

    Private Sub OnTableViewMouseLeftButtonUp(e As MouseButtonEventArgs)
        If Me.IsRowDoubleClick Then
            Dim tv = CType(e.Source, DevExpress.Xpf.Grid.TableView)
            ' A statement opens in the editor through OpenInEditor. SydadexFile rows open with no
            ' line number, and FileInfo rows open through the overload that does no checks.
            If TypeOf tv.Grid.SelectedItem Is StatementInfo Then
                ExtensionesDeStatementInfo.OpenInEditor(TryCast(tv.Grid.SelectedItem, StatementInfo))
            ElseIf TypeOf tv.Grid.SelectedItem Is SydadexFile Then
                AbrirFichero(TryCast(tv.Grid.SelectedItem, SydadexFile), Nothing)
            ElseIf TypeOf tv.Grid.SelectedItem Is FileInfo Then
                AbrirFichero(TryCast(tv.Grid.SelectedItem, FileInfo))
            End If
        End If
        Me.IsRowDoubleClick = False
    End Sub

    Private Sub OnTableViewShowGridMenu(e As GridMenuEventArgs)

        ' Only row-cell menus get item commands. Each row type supplies its own commands, which
        ' are turned into bar items and appended to the popup menu.
        If e.MenuType = GridMenuType.RowCell Then
            Dim menuInfo = TryCast(e.MenuInfo, GridCellMenuInfo)
            Dim dat = TryCast(menuInfo.Row.Row, Object)

            Dim comandos As IEnumerable(Of Comando) = Nothing
            If TypeOf dat Is StatementInfo Then
                comandos = CType(dat, StatementInfo).Comandos
            ElseIf TypeOf dat Is SydadexFile Then
                comandos = CType(dat, SydadexFile).Commands(CodeView, Project)
            ElseIf TypeOf dat Is FileInfo Then
                comandos = CType(dat, FileInfo).Commands(CodeView, Project)
            End If

            ' Rows of other types, and rows with no commands, leave the menu unchanged.
            If Not comandos.IsNullOrEmpty Then
                Dim items As List(Of BarItem) = DorsaVel.DXFunctions.CreateBarItems(comandos).ToList
                For Each barItem In items
                    CType(menuInfo.Menu, PopupMenu).Items.Add(barItem)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Iterator: it runs again on each enumeration. With no project it yields nothing; otherwise it
    ''' yields a Schema built from the project itself first, then each of the project's schemas.
    ''' </summary>
    Public ReadOnly Iterator Property Schemas As IEnumerable(Of Schema)
        Get
            If Project Is Nothing Then
                Return
            End If
            Dim projectSchema As New Schema(Project)
            Yield projectSchema

            For Each item In Project.Schemas
                Yield item
            Next
        End Get
    End Property

End Class
End Namespace
