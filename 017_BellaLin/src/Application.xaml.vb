' Sets up the WPF application on top of SydadexApplication. A shared constructor registers panel
' modules and factories once. Startup merges resource dictionaries and starts watching the
' single-instance lock file. Every main window is kept in a list: activating one makes it the
' application's MainWindow, and closing the last one hands over to the base class. Opening a file
' reuses a window that already shows the same path, otherwise it registers a new window. Another
' instance signals by deleting the lock file, and this instance then opens the requested files on
' the UI thread.
Imports System.IO
Imports System.Windows
Imports System.Windows.Threading
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.Reports
Imports Sydadex.Sql
Imports BellaLin.Models

Namespace BellaLin
Partial Public Class [Application]
    Inherits SydadexApplication

    ''' <summary>
    ''' Optional plugin whose status check gates loading a file from the command line or the flavor
    ''' location; when it is Nothing the check falls to ByDefaultTrue.
    ''' </summary>
    Public Shared Property Plugin As MiddlewarePlugin

    ''' <summary>
    ''' Command-line words that force the flavor's read-only state; they are matched as whole
    ''' arguments and are dropped before a file argument is picked.
    ''' </summary>
    Private Const FORCE_ANALYSIS_MODE_PARAM_NAME As String = "analysis"
    Private Const FORCE_VIEWER_MODE_PARAM_NAME As String = "viewer"

    ''' <summary>
    ''' Backing field for Flavor; it stays Nothing until Flavor is first read or set.
    ''' </summary>
    Private Shared _AnalysisFlavor As AnalysisFlavor

    ''' <summary>
    ''' Palette name reported when the application theme has no palette name of its own.
    ''' </summary>
    Friend Const CustomPaletteName As String = "CustomPalette"

    ''' <summary>
    ''' Watches the instance lock file; it is created disabled and only enabled in OnStartup, after
    ''' its path and filter are set.
    ''' </summary>
    Private WithEvents NewInstanceAttemptsFileWatcher As New FileSystemWatcher With {.EnableRaisingEvents = False}

    ''' <summary>
    ''' Every main window registered by this class, in opening order; it decides the active window
    ''' and when a close reaches the base class.
    ''' </summary>
    Private MainWindowList As New List(Of View.MainWindow)

    ''' <summary>
    ''' Set while this instance saves and unlocks the lock file; the Deleted handler returns early
    ''' whenever it is set.
    ''' </summary>
    Private UnlockingFile As Boolean

    ''' <summary>
    ''' Runs once before the class is first used, so the column-property modules, the Appearance
    ''' options page, the Dashboard save-as handler and the column view-model factory are registered
    ''' before any window asks for them.
    ''' </summary>
    Shared Sub New()
        PanelColumnProperties.RegisterModule(
                                New PanelModuleLoader(Of PanelColumnPropertiesModuleOptions)(
                                    VistasPropiedadesColumna.ReportClassic,
                                    Function(options) New View.PanelSydadexColumnStyleModule(options.Column)))

        ' The data-input module is only offered when the options carry a query; with the
        ' null-conditional, Nothing options count as no query.
        PanelColumnProperties.RegisterModule(
                                New PanelModuleLoader(Of PanelColumnPropertiesModuleOptions)(
                                    VistasPropiedadesColumna.InputData,
                                    Function(options) New View.PanelColumnDataInputModule(options.Column),
                                    Function(options) options?.Query IsNot Nothing))

        ' DisplayIndex 3 sets where the Appearance page sits among the global option pages.
        PanelGlobalOptions.RegisterModule(
                                New PanelModuleLoader(Of PanelModuleOptions)(
                                    "Appearance",
                                    Function(options) New View.PanelGlobalOptionsAppearanceModule(options)) With {.DisplayIndex = 3})

        ExtensionesDeSaveable.RegisterCustomSaveAsInDocumentServer(Of Dashboard)(Function(a) View.PanelSaveReportInDocumentServer.SaveDashboardInDocumentServer(a))
        MetodosColumnas.RegisterViewModelsConstructor(Of QueryColumnCollection)(Function(collection) New View.AnalysisQueryColumnViewModelCollection(collection))
        RecentCatalog.LoadPreferedCatalogLanguages()
    End Sub

    Public Shared Property Flavor As AnalysisFlavor
        Get
            ' Assigns through the setter, not the field, so the command-line overrides also apply
            ' to the default flavor.
            If _AnalysisFlavor Is Nothing Then
                Flavor = New AnalysisFlavor With {.IsReadOnly = False, .Location = Nothing}
            End If

            Return _AnalysisFlavor
        End Get
        Set(value As AnalysisFlavor)
            ' Both overrides run in order, so when both analysis and viewer are passed, viewer
            ' wins and the flavor ends read-only. A Nothing value is stored as is, and the next
            ' read builds a fresh default.
            If Not value Is Nothing Then
                If IsAnalysisModeForcedByCommandlineArgs Then
                    value.IsReadOnly = False
                End If

                If IsViewerModeForcedByCommandlineArgs Then
                    value.IsReadOnly = True
                End If
            End If

            _AnalysisFlavor = value
        End Set
    End Property

    Public Shared ReadOnly Property IsAnalysisModeForcedByCommandlineArgs As Boolean
        Get
            ' Whole-argument match against every argument, including the executable path at index
            ' 0.
            Return Environment.GetCommandLineArgs().EmptyIfNull().Contains(FORCE_ANALYSIS_MODE_PARAM_NAME)
        End Get
    End Property

    Public Shared ReadOnly Property IsViewerModeForcedByCommandlineArgs As Boolean
        Get
            Return Environment.GetCommandLineArgs().EmptyIfNull().Contains(FORCE_VIEWER_MODE_PARAM_NAME)
        End Get
    End Property

    Public Overrides ReadOnly Property ThemePaletteName As String
        Get
            Dim th = ThemeColors.ApplicationTheme
            ' Without an application theme the predefined Brickwork palette is used; a theme with
            ' no palette name yields CustomPaletteName through IfIsNull.
            Return If(th Is Nothing, DevExpress.Xpf.Core.PredefinedThemePalettes.Brickwork.Name, th.PaletteName.IfIsNull(CustomPaletteName))
        End Get
    End Property

    Public Overrides ReadOnly Property IsAnyDocumentOpened As Boolean
        Get
            Return MainWindowList.Any(Function(mw) mw.IsAnyDocumentOpened)
        End Get
    End Property

    Protected Overrides Sub InitialLoadTheme()
        ' Creamos los temas para poder cambiar el tema si se pide
        Dim th = ThemeColors.ApplicationTheme?.ThemePallette

        ' Light and dark variants are built from the custom palette and registered before the base
        ' load, so the theme can later be switched to either; without a palette only the base load
        ' runs.
        If Not th Is Nothing Then
            Dim themeLight = DevExpress.Xpf.Core.Theme.CreateTheme(th, DevExpress.Xpf.Core.Theme.Office2019White)
            Dim themeBlack = DevExpress.Xpf.Core.Theme.CreateTheme(th, DevExpress.Xpf.Core.Theme.Office2019Black)

            DevExpress.Xpf.Core.Theme.RegisterTheme(themeLight)
            DevExpress.Xpf.Core.Theme.RegisterTheme(themeBlack)
        End If
        MyBase.InitialLoadTheme()
    End Sub

    Public Function CurrentMainWindow() As View.MainWindow
        ' Returns Nothing when no registered window is active, for example while another
        ' application has focus, and GetDocumentInfo then yields Nothing too.
        Return MainWindowList.Where(Function(win) win.IsActive).FirstOrDefault()
    End Function

    Public Overrides Function GetDocumentInfo() As DocumentInfo
        Return CurrentMainWindow()?.GetDocumentInfo()
    End Function

    Private Sub CambiarMainWindow(mw As Window)
        ' Assigns only on change, so activating the current window does not reassign the
        ' application's MainWindow.
        If Not MainWindow Is mw Then
            MainWindow = mw
        End If
    End Sub

    Public Overloads Function NewMainWindow(filename As String) As View.MainWindow
        Dim w = New View.MainWindow(filename)
        RegisterMainWindow(w)
        Return w
    End Function

    Private Sub RegisterMainWindow(w As View.MainWindow)
        ' Count is converted to Boolean, with nonzero meaning True, so the Closed handler is
        ' attached only when a window is already registered; the first window gets none here.
        ' Activated is hooked for every window, so focusing a window makes it the application's
        ' MainWindow.
        If MainWindowList.Count Then
            AddHandler w.Closed, AddressOf OnMainWindowClosed
        End If

        AddHandler w.Activated, AddressOf OnMainWindowActivated
        MainWindowList.Add(w)
    End Sub

    Public Sub AbrirNuevaMainWindow(filename As String)
        ' Reuses a window already showing the same localizator instead of opening the file twice.
        If Not ActivaWindowExistente(filename) Then
            NewMainWindow(filename).Show()
        End If
    End Sub

    Public Sub AbrirNuevaMainWindow(inf As Dashboard)
        ' There is no reuse check here; the window is registered at once but shown later, at
        ' Render priority, through the dispatcher.
        Dim w = New View.MainWindow(inf)

        RegisterMainWindow(w)

        Dispatcher.BeginInvoke(New Action(Sub() w.Show()), DispatcherPriority.Render)
    End Sub

    Public Function ActivaWindowExistente(localizator As String) As Boolean
        ' Compares by the opened path's Localizator; windows with no opened path are skipped, and
        ' only the first match is activated.
        Dim window = MainWindowList.Where(Function(w) w.OpenedPath() IsNot Nothing AndAlso w.OpenedPath().Localizator = localizator).FirstOrDefault()

        If Not window Is Nothing Then
            window.Activate()
            Return True
        End If

        Return False
    End Function

    Private Sub OnMainWindowActivated(sender As Object, e As EventArgs)
        CambiarMainWindow(sender)
    End Sub

    Protected Overrides Sub OnMainWindowClosed(sender As Object, e As EventArgs)
        Dim w = DirectCast(sender, View.MainWindow)

        ' Removing the window and its Activated handler keeps the list in step; the base close
        ' handling only runs once the last window is gone.
        MainWindowList.Remove(w)
        RemoveHandler w.Activated, AddressOf OnMainWindowActivated

        If MainWindowList.Count = 0 Then
            MyBase.OnMainWindowClosed(sender, e)
        End If
    End Sub

    Protected Overrides Sub OnStartup(e As StartupEventArgs)
        MyBase.OnStartup(e)
        LoadResources()

        ' The watcher is enabled last, once Filter and Path point at the lock file; the FileName
        ' notify filter covers creations, deletions and renames.
        With NewInstanceAttemptsFileWatcher
            .Filter = InstanceAttempt.LockFile.Name
            .Path = InstanceAttempt.LockFile.DirectoryName
            .NotifyFilter = NotifyFilters.FileName
            .EnableRaisingEvents = True
        End With
    End Sub

    Friend Shared Function AppResources() As IEnumerable(Of ResourceDictionary)
        ' Two dictionaries: the chart palette template from DorsaVel, and the panel resources from
        ' this assembly, whose pack URI is built from the assembly name.
        Return {New ResourceDictionary With {.Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/ChartPredefinedPaletteTemplate.xaml")},
        New ResourceDictionary With {.Source = New Uri($"pack://application:,,,/{GetType(Application).Assembly.AssemblyName()};component/View/Themes/PanelResources.xaml")}}
    End Function

    Friend Sub LoadResources()
        ' Each call creates new dictionary instances and merges them into the application
        ' resources.
        AppResources.ForEach(Sub(res) Resources.MergedDictionaries.Add(res))
    End Sub

    Public Overrides Function NewMainWindow() As Window
        Dim filename As String = Nothing

        ' When the status check fails, no file is chosen and an empty window opens.
        If TryCheckStatus() Then

            ' The mode words are filtered out first so they are never taken as a file. Index 0 is
            ' the executable, so app.exe viewer a.rep becomes app.exe, a.rep, and a.rep is opened.
            Dim args = Environment.GetCommandLineArgs().EmptyIfNull().Where(Function(param) Not param.IsIn(FORCE_ANALYSIS_MODE_PARAM_NAME, FORCE_VIEWER_MODE_PARAM_NAME))

            If args.Count > 1 Then
                filename = args.ElementAt(1)
            Else
                ' Without a file argument, a directory location on the flavor is searched for rep
                ' files in all its directories; a single match is opened, while zero or several
                ' matches leave the window empty.
                Dim location = Flavor?.Location?.TryToDirectoryLocation()

                If Not location Is Nothing Then
                    Dim files = Flavor?.Location?.TryToDirectoryLocation().TryGetFilesAllDirectories(FileExtensions.rep).EmptyIfNull().ToList()

                    If files.Count = 1 Then
                        filename = files.First().Localizator
                    End If
                End If
            End If
        End If

        Return NewMainWindow(filename)
    End Function

    Private Function TryCheckStatus() As Boolean
        ' With Plugin unset the null-conditional gives Nothing, and ByDefaultTrue turns that
        ' nullable result into the Boolean.
        Return (Plugin?.TryCheckStatus()).ByDefaultTrue()
    End Function

    ''' <summary>
    ''' Another instance signals by deleting the lock file. The watcher raises this event off the UI
    ''' thread, so the work is queued to the dispatcher.
    ''' </summary>
    Private Sub OnNewInstanceAttempt() Handles NewInstanceAttemptsFileWatcher.Deleted
        If UnlockingFile Then
            Return
        End If

        Dispatcher.BeginInvoke(New Action(Sub()
                                              ' Reads the pending attempts and locks the file.
                                              ' AppActivate brings this process forward, and any
                                              ' failure there is ignored so the files still open.
                                              Dim attempts = InstanceAttempt.LockFileAndRead()

                                              If Not attempts.IsNullOrEmpty() Then
                                                  Try
                                                      AppActivate(Process.GetCurrentProcess().Id)
                                                  Catch
                                                  End Try

                                                  ' Iterates a copy, so removing each handled attempt
                                                  ' does not disturb the loop. Attempts without
                                                  ' parameters are dropped unopened, and only the
                                                  ' first parameter of each attempt is opened.
                                                  For Each t In attempts.ToList()
                                                      If t.Parameters.EmptyIfNull().Count <> 0 Then
                                                          Dim filename = t.Parameters.First()

                                                          AbrirNuevaMainWindow(filename)
                                                      End If

                                                      attempts.Remove(t)
                                                  Next
                                              End If
                                              ' The flag is set for the duration of
                                              ' SaveAndUnlockFile, so the handler above returns
                                              ' early while it runs.
                                              UnlockingFile = True
                                              InstanceAttempt.SaveAndUnlockFile()
                                              UnlockingFile = False
                                          End Sub))
    End Sub

    Private Sub Application_LoadCompleted(sender As Object, e As System.Windows.Navigation.NavigationEventArgs) Handles Me.LoadCompleted
        ' Records in the session information that loading has finished.
        SessionInformation.Add(Literals.ApplicationLoadCompleted)
    End Sub

    Protected Overrides Function ReadUserProperties() As IUserProperties(Of RecentFile)
        ' Returns the shared current properties; reading Flavor here builds the default flavor if
        ' none was set yet.
        Dim prop = AnalysisUserProperties.Current

        If Flavor.IsReadOnly Then
            prop.ReadOnlyMode = prop.ReadOnlyMode
        End If

        Return prop
    End Function

    Public Overrides Function GetSplashScreenOptions() As SplashScreenOptions
        Dim th = ThemeColors.ApplicationTheme

        ' No theme means no splash options. Otherwise the theme's Main string, for example
        ' #FF336699, is parsed as a colour for the splash background.
        Return If(th Is Nothing,
                  Nothing,
                  New SplashScreenOptions With {.BackgroundColorBrush = New Media.SolidColorBrush(Media.ColorConverter.ConvertFromString(th.Main))})
    End Function

End Class

End Namespace
