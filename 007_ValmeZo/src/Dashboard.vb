' Represents a dashboard document that holds reports, parameters, user business items and a lazily
' loaded catalog, and that saves and audits itself. The parameterless constructor leaves the
' instance uninitialized. Initialize or ForceInitialization then runs InicializarDespuesDeAbrir,
' which loads the catalog and calls InitializeChildren. The catalog constructors mark the instance
' initialized at once. Catalog loading reads the definition's text, deserializes it, strips
' unauthorized items and pushes the result to parameters, reports, panels and connection settings
' through UpdateCatalogOnChildren. Load failures go through HandleCatalogLoadingErrors, which
' raises the shared ImposibleAccederCatalogo event and retries only if a listener changed the
' catalog location or credentials.
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Threading

<Image(Images16.Document)>
Partial Public Class Dashboard
    Implements ISaveableAs
    Implements ISaveableWithoutSaveLocation
    Implements ICustomSaveable
    Implements IInitialize
    Implements IDashboard
    Implements IContainer(Of IReportBase)
    Implements IParameterDependent
    Implements ICatalogLoader

    Public Shared ReadOnly Property Extension As FileExtensions = FileExtensions.rep

    Public ReadOnly Property FileExtension As FileExtensions
        Get
            Return Extension
        End Get
    End Property

    ''' <summary>
    ''' Generated once per instance. CreateReportDefinition copies it, and OnBeforeSaveAs replaces
    ''' it through RenewGuid, so a saved-as copy gets its own value.
    ''' </summary>
    Public Property Guid As String = Maths.CreateGuid(8) Implements IDashboard.Guid
    Public Property EncryptionPassword As String Implements IDashboard.EncryptionPassword
    Public Property IsReadOnly As Boolean Implements IDashboard.IsReadOnly
    Public Property ExecuteQueriesAutomatically As Boolean = True Implements IDashboard.ExecuteQueriesAutomatically
    Public Property FontProperties As IFontProperties Implements IDashboard.FontProperties

    Private _AdmiteDataInput As Boolean
    Public Property AllowDataInput As Boolean Implements IDashboard.AllowDataInput
        Get
            Return _AdmiteDataInput
        End Get
        Set(value As Boolean)
            _AdmiteDataInput = value
        End Set
    End Property

    Public Property Documentation As String Implements IDashboard.Documentation
    Public Property CustomActions As IEnumerable(Of CustomDashboardAction) Implements IDashboard.CustomActions
    Public Property DefaultChartPalete As ChartPalette = ChartPalette.Office Implements IDashboard.DefaultChartPalete
    Public Property Timeout As Integer = 60 Implements IDashboard.Timeout
    ''' <summary>The MaxRows of new dashboards (Nothing: no limit); the host may set it.</summary>
    Public Shared DefaultMaxRows As Integer? = Nothing
    ''' <summary>
    ''' The initializer reads the shared DefaultMaxRows when the instance is constructed, so
    ''' changing the shared value later does not affect dashboards that already exist.
    ''' </summary>
    Public Property MaxRows As Integer? = DefaultMaxRows Implements IDashboard.MaxRows
    Public Property ShowFiltersAsButtons As Boolean = True Implements IDashboard.ShowFiltersAsButtons
    ''' <summary>
    ''' Counter that CreateReport uses to number new report names; InitializeChildren resets it to
    ''' the number of loaded reports.
    ''' </summary>
    Public NumReports As Integer = 0

    Public Property CatalogDefinition As CatalogDefinition
        Get
            Return _CatalogDefinition
        End Get
        Set(value As CatalogDefinition)
            ' A reload happens only when a catalog is already loaded and the serialized forms of
            ' the old and new definitions differ. Before the first load the value is just stored,
            ' and the Catalogo getter loads it on demand.
            Dim reload As Boolean = False
            If Catalog IsNot Nothing Then
                If Not value?.SydadexSerialize.IsEqual(_CatalogDefinition?.SydadexSerialize) Then
                    reload = True
                End If
            End If

            ' The field is assigned before ReloadCatalog so that the reload works from the new
            ' definition.
            _CatalogDefinition = value
            If reload Then Me.ReloadCatalog()
        End Set
    End Property


    Private _CatalogDefinition As CatalogDefinition

    Private _CatalogGuid As String
    Public Property CatalogGuid As String Implements IDashboard.CatalogGuid
        Get
            ' While a catalog is loaded its own Guid takes precedence, and the stored value is
            ' ignored. Catalog is already non-null here, so reading Catalogo does not trigger a
            ' load.
            Return If(Catalog IsNot Nothing, Catalogo?.Guid, _CatalogGuid)
        End Get
        Set(value As String)
            _CatalogGuid = value
        End Set
    End Property

    Public Property Name As String Implements IDashboard.Name
        Get
            ' Falls back to the localized new-document literal when there is no ReportDefinition.
            Return If(ReportDefinition IsNot Nothing, ReportDefinition.NameWithoutOrderString, Language.Literals.NewDocument)
        End Get
        Set(value As String)

        End Set
    End Property

    Public Event LocationChanged As EventHandler

    Public ReadOnly Property DefaultFileName As String Implements ISaveableAs.DefaultFileName
        Get
            ' For example, a dashboard named Sales gives "Sales.rep", because the enum value is
            ' formatted by its name.
            Return $"{Name}.{Extension}"
        End Get
    End Property

    Private Property SaveLocation As FileLocation Implements ISaveable.SaveLocation, ISaveableAs.SaveLocation
        Get
            ' Only FileLocation instances count as a save location; any other kind yields Nothing,
            ' and CanSave and CustomSave then depend on SaveUrl.
            Return TryCast(ReportDefinition?.Location, FileLocation)
        End Get
        Set(value As FileLocation)
            ' Assigning a location replaces the whole ReportDefinition, which also raises
            ' LocationChanged.
            ReportDefinition = CreateReportDefinition(value)
        End Set
    End Property

    ''' <summary>
    ''' A Nothing location gives a definition with no location, file name or name, but it still
    ''' carries this dashboard's Guid.
    ''' </summary>
    Friend Function CreateReportDefinition(location As FileLocation) As ReportDefinition
        Dim result As New ReportDefinition
        result.Location = location
        result.Guid = Guid
        result.FileName = location?.FileName
        result.Name = location?.NameWithoutExtension
        Return result
    End Function

    Private ReadOnly Property ReadLocation As FileLocation Implements ISaveableWithoutSaveLocation.ReadLocation
        Get
            ' Unlike SaveLocation, this returns the location whatever its kind, so reading and
            ' auditing work for non-file documents.
            Return ReportDefinition?.Location
        End Get
    End Property

    Public Overloads Property ReportDefinition As ReportDefinition
        Get
            Return _ReportDefinition
        End Get
        Set(value As ReportDefinition)

            _ReportDefinition = value
            ' Raised on every assignment, including assigning the same definition again.
            RaiseEvent LocationChanged(Me, EventArgs.Empty)
        End Set
    End Property


    Private _ReportDefinition As ReportDefinition
    Public Property Reports As IEnumerable(Of IReportBase) Implements IDashboard.Reports, IContainer(Of IReportBase).Items
    Public ReadOnly Property ActualReports As IEnumerable(Of Report)
        Get
            Return Reports.ActualReports
        End Get
    End Property

    Public ReadOnly Property ActualReportsCount As Integer
        Get
            Return ActualReports.Count
        End Get
    End Property

    Public Function CreateReport() As Report
        ' The counter is incremented before formatting, so the first report is numbered 1.
        ' CreateReport does not add the report to Reports; NewReport does that.
        NumReports += 1
        Return New Report(Me) With {.Name = String.Format(Language.Literals.ReportParameter, NumReports)}
    End Function

    Public Function NewReport(name As String) As Report
        ' The custom name replaces the generated one after the report is added, but the counter
        ' still advances.
        Dim result = NewReport()
        result.Name = name
        Return result
    End Function

    Public Function NewReport() As Report
        Dim result = CreateReport()
        ' Reports is rebuilt as a new sequence; EmptyIfNull lets the first report be added when
        ' Reports is Nothing.
        Reports = Reports.EmptyIfNull.Concat({result})
        Return result
    End Function


    Public Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' The flag records whether initialization counts as done. The public parameterless constructor
    ''' passes False so that Initialize or ForceInitialization completes the setup later.
    ''' </summary>
    Private Sub New(initialized As Boolean)
        MyBase.New
        _IsInitialized = initialized

    End Sub

    ''' <summary>
    ''' Crea un nuevo documento con el catálogo especificado
    ''' </summary>
    Public Sub New(catalog As CatalogDefinition)
        ' Passing True means InicializarDespuesDeAbrir and the Catalogo setter skip child
        ' initialization for dashboards created with a catalog.
        Me.New(True)
        ' No catalog is loaded yet, so the CatalogDefinition setter only stores the value and does
        ' not reload.
        Me.CatalogDefinition = catalog
    End Sub

    Public Sub New(catalog As CatalogDefinition, catalogInfo As IReadedCatalogInfo)
        Me.New(catalog)
        ' Uses a catalog the caller has already read instead of loading one. SetLoadedCatalog does
        ' not call UpdateCatalogOnChildren.
        Me.CatalogString = catalogInfo.CatalogString
        SetLoadedCatalog(catalogInfo.Catalog)
        AuditDocument("New")
    End Sub

    Public Sub New(catalog As FileLocation)
        Me.New(New CatalogDefinition(catalog))
    End Sub

    Public Sub New(catalogo As FileInfo)
        Me.New(catalogo.ToFileLocation)
    End Sub

    Public Event CatalogUpdated As EventHandler

    ''' <summary>
    ''' True means the next LoadCatalog rereads the text from the definition. ReadCatalogString
    ''' clears it, a successful deserialization sets it again, and OnReloadIfNeededError also sets
    ''' it. After a failed deserialization it stays False, so a retry reuses the text already read.
    ''' </summary>
    Private ShouldReadCatalogString As Boolean = True

    Private Property CatalogString As String Implements IReadedCatalogInfo.CatalogString

    Private Property UserCatalog As String Implements ICatalogLoader.UserCatalog

    Private Sub ReadCatalogString() Implements ICatalogLoader.ReadCatalogString
        CatalogString = CatalogDefinition.ReadAllText
        ShouldReadCatalogString = False
    End Sub

    Private Sub PerformLoadTask() Implements ICatalogLoader.PerformLoadTask
        With Catalogo
        End With
    End Sub

    Private Sub OnCatalogUpdated() Implements ICatalogLoader.OnCatalogUpdated
        RaiseEvent CatalogUpdated(Me, EventArgs.Empty)
    End Sub

    Public Sub OnReloadIfNeededError() Implements ICatalogLoader.OnReloadIfNeededError
        ShouldReadCatalogString = True
    End Sub

    Private __LoadedCatalog As ICommonCatalog

    Private Property Catalog As ICommonCatalog Implements IReadedCatalogInfo.Catalog
        Get
            Return __LoadedCatalog
        End Get
        Set(value As ICommonCatalog)
            __LoadedCatalog = value
        End Set
    End Property


    ''' <summary>
    ''' Unauthorized business items are removed before anything uses the catalog. UserCatalog
    ''' becomes the user name, or empty when there is no user. Passing Nothing only clears Catalog
    ''' and leaves UserCatalog unchanged.
    ''' </summary>
    Private Sub SetLoadedCatalog(cat As ICommonCatalog)
        Catalog = cat
        If cat IsNot Nothing Then
            Catalog.RemoveUnauthorizedBusinessItems()
            UserCatalog = (cat.User?.Username).EmptyIfNull
        End If
    End Sub

    Private Sub LoadCatalog()
        SessionInformation.Add(
            NameOf(LoadCatalog),
            Sub()
                Try
                    ' The catalog is cleared first so that a failed load leaves no stale catalog
                    ' behind.
                    Catalog = Nothing
                    If CatalogDefinition IsNot Nothing Then
                        If ShouldReadCatalogString Then ReadCatalogString()
                        SessionInformation.Add(
                            "Deserialize catalog",
                            Sub()
                                SetLoadedCatalog(CatalogString.SydadexDeserialize(Of ICommonCatalog))
                            End Sub)
                        ShouldReadCatalogString = True
                    End If
                Catch ex As Exception
                    ' Every failure is rethrown with the definition's location and file name. The
                    ' Finally block still runs, so a catalog assigned before a later failure is
                    ' still pushed to the children.
                    Throw New ReadingCatalogException(ex, CatalogDefinition?.Location, CatalogDefinition?.FileName)
                Finally
                    If Catalog IsNot Nothing Then
                        UpdateCatalogOnChildren()
                    End If
                End Try
            End Sub
        )
    End Sub

    Private Sub HandleCatalogLoadingErrors(ex As Exception)
        ' The shared event gets a snapshot of the definition taken before listeners can replace
        ' it. After the event, the load is retried only if the localizator changed or the listener
        ' reports new credentials.
        Me.ReloadCatalogIfNeeded()
        Dim cat = CatalogDefinition
        Dim arg As New DashboardCatalogErrorEventArgs(Me, ex)
        RaiseEvent ImposibleAccederCatalogo(arg)
        ' For example, if a listener points CatalogDefinition at another file, the localizators
        ' differ and the load is retried. If nothing changed, the exception is rethrown, wrapped
        ' in UserAcceptedException when a listener marked it Handled.
        If cat?.Localizator = CatalogDefinition.Localizator AndAlso Not arg.HasChangedCredentials Then
            If arg.Handled Then Throw New UserAcceptedException(ex) Else Throw ex

        End If
        ' Each new failure comes back through HandleCatalogLoadingErrors, so retries continue as
        ' long as listeners keep changing the location or credentials.
        LoadCatalogHandlingErrors()
    End Sub

    Private Sub LoadCatalogHandlingErrors()
        Try
            LoadCatalog()
        Catch ex As Exception
            HandleCatalogLoadingErrors(ex)
        End Try

    End Sub

    Private Sub UpdateCatalogOnChildren()
        Dim si = SessionInformation.Add("UpdateCatalogOnChildren")
        ' User items are attached to the catalog first so that reports and panels updated
        ' afterwards can resolve them.
        EnsureUserBusinessItemsInCatalog()

        ' Catalog parameters are merged into the dashboard's existing sequence with
        ' ConcatOnlyNews, and the existing parameters are kept.
        Parameters = Parameters.ConcatOnlyNews(Catalog?.Parameters.EmptyIfNull)
        ActualReports.ForEach(Sub(report) report.UpdateCatalogOnChildren())
        UpdatePanelsCatalog()
        UpdateDataSourceAlternativo()
        si.EndTime = DateTime.Now
    End Sub

    Private Sub UpdatePanelsCatalog()
        ' Queries are collected into a list before the parallel loop, which calls UpdateCatalog on
        ' different queries concurrently.
        Dim queries As List(Of Query) = AllPanels.
            Select(Function(p) p.Consulta).
            SkipNulls.
            ToList()
        SessionInformation.Add(NameOf(UpdatePanelsCatalog), Sub() Parallel.ForEach(queries, Sub(q) q.UpdateCatalog()))
    End Sub

    Private Sub EnsureUserBusinessItemsInCatalog()
        ' Does nothing when there are no user items or no catalog loaded.
        If Me.UserBusinessItems.IsNotNullOrEmpty AndAlso Catalog IsNot Nothing Then
            ' The Contains check keeps repeated calls from adding the user-items folder to the
            ' catalog more than once.
            If Not Catalog.Items.Contains(UserBusinessItemsContainer) Then Catalog.Items = Catalog.Items.ConcatOne(UserBusinessItemsContainer).ToList
            ' Every nested user item, not only the top-level ones, that points at a different
            ' catalog is re-pointed to the current one.
            Me.UserBusinessItems.SelectMany(Function(item) item.AllBusinessItems).ToList.Where(Function(item) item.Catalog IsNot Me.Catalog).ForEach(Sub(bi As UserBusinessItem) bi.SetCatalog(Me.Catalog))
        End If
    End Sub

    ''' <summary>
    ''' Excluded from data-contract serialization, so the flag's value comes from the constructor
    ''' that built the instance.
    ''' </summary>
    <IgnoreDataMember>
    Private _IsInitialized As Boolean

    ''' <summary>
    ''' Lanza la consulta de creación del catálogo si fuera necesaria
    ''' </summary>
    Public Property Catalogo As ICommonCatalog
        Get
            ' The first read triggers a load. It throws if the error handler rethrows, and returns
            ' Nothing when there is no definition.
            If Catalog Is Nothing Then LoadCatalogHandlingErrors()
            Return Catalog
        End Get
        Set(value As ICommonCatalog)
            ' Compares by reference, so assigning the same instance does nothing. Assigning a
            ' catalog to an uninitialized dashboard finishes the initialization that
            ' InitializeChildren deferred.
            If value IsNot Catalog Then
                SetLoadedCatalog(value)
                UpdateCatalogOnChildren()
                If Not _IsInitialized Then InitializeChildren()
            End If
        End Set
    End Property

    Public ReadOnly Property EsCatalogoRemoto As Boolean
        Get
            ' Any location other than FileInfoLocation counts as remote.
            Return TryCast(CatalogDefinition.Location, FileInfoLocation) Is Nothing
        End Get
    End Property

    Public ReadOnly Property ExecutedQueries As Integer
        Get
            ' Counts the RenreVo requests of every panel in every report.
            Return AllPanels.SelectMany(Function(panel) panel.RenreVoRequests).Count
        End Get
    End Property

    Private _ConnectionMode As ConnectionMode = Common.ConnectionMode.Default

    Public Property ConnectionMode As ConnectionMode Implements IDashboard.ConnectionMode
        Get
            Return _ConnectionMode
        End Get
        Set(value As Common.ConnectionMode)
            _ConnectionMode = value
            ' The new mode reaches the catalog only if one is loaded; otherwise
            ' UpdateCatalogOnChildren applies it when a catalog is loaded.
            UpdateDataSourceAlternativo()
        End Set
    End Property

    Private _CustomConnection As IDataSource

    Public Property CustomConnection As IDataSource Implements IDashboard.CustomConnection
        Get
            Return _CustomConnection
        End Get
        Set(value As IDataSource)
            _CustomConnection = value
            ' Follows the same rule as ConnectionMode: the value is pushed now if a catalog is
            ' loaded, or at the next catalog update.
            UpdateDataSourceAlternativo()
        End Set
    End Property

    Public Function DataSourceActivo() As IDataSource
        ' Goes through Catalogo, so it may trigger a catalog load.
        Return Catalogo?.ActiveDataSource
    End Function

    Public ReadOnly Property Contenido As IEnumerable(Of ICommonBusinessItem)
        Get
            Return Catalogo?.Items
        End Get
    End Property

    ''' <summary>
    ''' Abre el documento de un ReportDefinition
    ''' </summary>
    ''' <returns>the report actually loaded</returns>
    Public Shared Function Abrir(reportDefinition As ReportDefinition) As Dashboard
        Dim result As Dashboard = Nothing
        SessionInformation.Add(
            "ReadDocument",
            Sub()
                ' The result is assigned inside the lambda passed to SessionInformation.Add and is
                ' used after that call returns.
                result = reportDefinition.ReadDocument()
            End Sub)

        ' Audited against ReadLocation, because only the "Save" event uses SaveLocation.
        result.AuditDocument("Open")

        Return result
    End Function

    Public Shared EjecutarAlInicializar As Boolean = True

    ''' <summary>
    ''' Opens the dashboard aynchronously, not initializing it; call Initialize to init it.
    ''' </summary>
    Public Shared Async Function AbrirAsync(reportDefinition As ReportDefinition, token As CancellationToken) As Task(Of Dashboard)
        ' The shared flag is off while opening, so InitializeChildren does not run panels. It is
        ' shared by every instance, so any dashboard initialized in this window also skips
        ' auto-execution.
        Dashboard.EjecutarAlInicializar = False
        Dim result = Await Task.Run(Function() Abrir(reportDefinition))
        If token.IsCancellationRequested Then
            Throw New SydadexException(Language.Literals.DashboardOpeningDiscarded)
        End If
        Dashboard.EjecutarAlInicializar = True
        ' When there is just one report, run its pending panels immediately
        If result.ActualReports.Count = 1 Then result.ActualReports.Single.ExecutePendingPanels()
        Return result
    End Function

    ''' <summary>
    ''' Abre un report y ejecuta la inicialización sin hilos en segundo plano
    ''' </summary>
    Public Shared Function DeserializeWithoutBackgroundExecution(file As FileInfo) As Dashboard
        ' With AvoidMultiThread, Initialize skips InicializarDespuesDeAbrir, so
        ' ForceInitialization runs it here synchronously and with catalog error handling.
        Dim result = file.SydadexDeserialize(Of Dashboard)(New InitializationOptions() With {.AvoidMultiThread = True})
        result._ExecuteQueriesInBackgroundThread = False
        result.ForceInitialization()
        Return result
    End Function


    Dim _ExecuteQueriesInBackgroundThread As Boolean = True
    Public ReadOnly Property ExecuteQueriesInBackgroundThread As Boolean
        Get
            ' Always False under testing, whatever the field holds.
            Return Not CurrentDomain.IsTesting AndAlso _ExecuteQueriesInBackgroundThread
        End Get
    End Property

    Public Function CloneDashboard() As Dashboard
        Dim result As New Dashboard
        ' The clone's background-execution field is set to False, so its
        ' ExecuteQueriesInBackgroundThread is always False.
        result._ExecuteQueriesInBackgroundThread = False
        Me.SydadexSerialize()
        SydadexDeserializeInto(Me.SydadexSerialize, result)
        ' When the round trip loses panels, each sheet's layout is rebuilt from cloned panels of
        ' the matching source sheet. Reports and sheets are paired by index, so both dashboards
        ' are expected to have the same number of reports and sheets.
        If AllPanels.Count <> result.AllPanels.Count Then
            For i As Integer = 0 To ActualReports.Count - 1
                Dim rep0 = ActualReports.ElementAt(i)
                Dim rep1 = result.ActualReports.ElementAt(i)
                For j = 0 To rep0.Sheets.Count - 1
                    Dim panel0 = rep0.Sheets(j)
                    Dim panel1 = rep1.Sheets(j)
                    ' The new layout holds one child layout per cloned panel; for example, three
                    ' panels give three items, each wrapping one DataPanel.
                    Dim puntero = New Layout() With {
                    .Items = panel0.Paneles.SydadexClone.Select(Function(p) New Layout() With {.DataPanel = p}).ToList
                }

                    panel1.Layout = puntero
                Next
            Next
        End If
        ' Initialization happens only after the layouts are fixed, so it sees the rebuilt panels.
        result.ForceInitialization()
        Return result
    End Function

    ''' <summary>
    ''' The event is shared, so a handler receives catalog errors from every dashboard.
    ''' </summary>
    Public Shared Event ImposibleAccederCatalogo(arg As DashboardCatalogErrorEventArgs)

    Friend ReadOnly Property IsInitialized As Boolean
        Get
            Return _IsInitialized
        End Get
    End Property

    Public Overridable Function HasToInitialize() As Boolean
        Return True
    End Function

    Public Sub Initialize(opt As InitializationOptions) Implements IInitialize.Initialize
        ' Passes False, so catalog failures here are swallowed. Without a catalog,
        ' InitializeChildren then only sets parents and the dashboard stays uninitialized.
        If HasToInitialize() AndAlso Not opt.AvoidMultiThread Then InicializarDespuesDeAbrir(False)
    End Sub

    Friend Sub ForceInitialization()
        ' Unlike Initialize, this path routes load failures through HandleCatalogLoadingErrors.
        If Not IsInitialized Then InicializarDespuesDeAbrir(True)
    End Sub

    Private Sub InicializarDespuesDeAbrir(handleCatalogErrors As Boolean)
        If Not _IsInitialized Then
            SessionInformation.Add(
            NameOf(InicializarDespuesDeAbrir),
            Sub()
                Try
                    LoadCatalog()
                Catch ex As Exception
                    If handleCatalogErrors Then HandleCatalogLoadingErrors(ex)
                End Try

                ' A load that succeeds but yields no catalog is also sent to the handler, so
                ' listeners get a chance to supply one.
                If Catalog Is Nothing AndAlso handleCatalogErrors Then HandleCatalogLoadingErrors(New SydadexException(Language.Literals.ThisReportDoesNotHasCatalogSpecifyTheCatalogInOrderToUseTheReport))
                SessionInformation.Add(
                    "InitializeChildren",
                    Sub()
                        InitializeChildren()
                    End Sub)
            End Sub)
        End If
    End Sub

    Private Sub InitializeChildren()
        ' Returning early makes repeated calls harmless.
        If _IsInitialized Then Return
        ' Without a catalog only the parents are set and the dashboard stays uninitialized, so
        ' assigning the catalog later initializes it.
        If Catalog Is Nothing Then
            Reports.SetParents(Me)
            Return
        End If
        ' Numbering continues after the loaded reports (with 2, the next CreateReport names the third).
        NumReports = ActualReports.Count
        ' The dashboard counts as initialized only after its reports have been initialized against
        ' it.
        Reports.Initialize(Me)
        _IsInitialized = True
        If EjecutarAlInicializar AndAlso ActualReports.Count = 1 Then ActualReports.Single.ExecutePendingPanels()
    End Sub

    Public Property ShowCatalog As Boolean = True Implements IDashboard.ShowCatalog
    Public Property ShowSheetsInReportExplorer As Boolean Implements IDashboard.ShowSheetsInReportExplorer

    Public Sub UpdateDataSourceAlternativo()
        If Catalog IsNot Nothing Then
            ' Reads Catalogo rather than Catalog, but Catalog is already non-null here, so no load
            ' is triggered.
            Me.Catalogo.ConnectionMode = Me.ConnectionMode
            Me.Catalogo.CustomConnection = CustomConnection
        End If
    End Sub

    Public ReadOnly Property FirstReport As Report
        Get
            Return Me.ActualReports.FirstOrDefault
        End Get
    End Property

    Public ReadOnly Property AllPanels As IEnumerable(Of DataPanel)
        Get
            Return ActualReports.SelectMany(Function(r) r.Panels())
        End Get
    End Property

    Public Property Parameters As IEnumerable(Of Parameter) = New Parameter() {} Implements IDashboard.Parameters, IParameterDependent.Parameters

    ''' <summary>
    ''' Folder item whose Items are the top-level user business items;
    ''' EnsureUserBusinessItemsInCatalog adds it to the catalog.
    ''' </summary>
    Friend UserBusinessItemsContainer As New UserBusinessItem With {.Name = Language.Literals.UserItems, .Guid = "UserBusinessItemsFolder"}

    Public Property UserBusinessItems As IEnumerable(Of UserBusinessItem)
        Get
            Return UserBusinessItemsContainer.Items
        End Get
        Set(value As IEnumerable(Of UserBusinessItem))
            UserBusinessItemsContainer.Items = value.ToList
            ' Only top-level items get their Dashboard set here.
            UserBusinessItemsContainer.Items.EmptyIfNull.ForEach(Sub(item As UserBusinessItem) item.Dashboard = Me)
            OnUserBusinessItemsChanges()
        End Set
    End Property

    Public Sub OnUserBusinessItemsChanges()
        EnsureUserBusinessItemsInCatalog()
    End Sub

    Private Function NotNullUserBusinessItems() As IEnumerable(Of UserBusinessItem)
        ' Returns an empty array when there are no user items, so callers can concatenate or copy
        ' without a null check.
        Return If(UserBusinessItems.IsNullOrEmpty, New UserBusinessItem() {}, UserBusinessItems)
    End Function

    Public Sub AddUserBusinessItem(o As UserBusinessItem)
        UserBusinessItems = NotNullUserBusinessItems.Concat({o})
    End Sub

    Public Sub InsertUserBusinessItem(o As UserBusinessItem, posicion As UserBusinessItem)
        Dim newList = NotNullUserBusinessItems.ToList
        ' Inserts after posicion among top-level items. For example, in [A, B] with posicion A,
        ' IndexOf gives 0 and o goes to index 1, giving [A, o, B]. If posicion is not found,
        ' IndexOf returns -1 and o goes first.
        newList.Insert(newList.IndexOf(posicion) + 1, o)
        UserBusinessItems = newList
    End Sub

    Public Function AllUserBusinessItems() As List(Of UserBusinessItem)
        ' Flattens the whole tree of user items, including nested ones, into one list.
        Return NotNullUserBusinessItems.Cast(Of ICommonBusinessItem).
            AllRecursive(Function(bi As ICommonBusinessItem) bi.Items.OfType(Of ICommonBusinessItem)).
            OfType(Of UserBusinessItem).ToList
    End Function

    Public Sub RemoveIfExistsUserBusinessItem(userBusinessItem As UserBusinessItem)
        If AllUserBusinessItems().Contains(userBusinessItem) Then
            ' A top-level item is removed by replacing the whole sequence, which re-runs the
            ' setter's side effects.
            If UserBusinessItems.Contains(userBusinessItem) Then
                UserBusinessItems = UserBusinessItems.Except({userBusinessItem})

                Exit Sub
            End If

            For Each parent In AllUserBusinessItems()

                ' Otherwise the first parent that holds the item drops it by reference comparison.
                If parent.Items?.Contains(userBusinessItem) Then
                    parent.Items = parent.Items.Where(Function(i) i IsNot userBusinessItem).ToList
                    Exit For
                End If

            Next
        End If
    End Sub

    Public Event NecesitaEstablecerParametros(report As Report)

    ''' <summary>
    ''' Raised when some parameter the report uses has no value, so the user is asked for it.
    ''' </summary>
    Friend Sub RaisePreguntarParametrosSiDebe(report As Report)
        ' The event is raised only when at least one parameter the report uses is unassigned.
        If report.ParametersUsed.Any(Function(param) Not param.IsAssigned) Then
            RaiseEvent NecesitaEstablecerParametros(report)
        End If
    End Sub

    Friend Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements IParameterDependent.OnParametersUpdated
        For Each report In ActualReports
            ' Reports that use a changed parameter drop their cached column expression information
            ' and get a new RenreVo seed.
            If report.ParametersUsed.Any(Function(param) updatedParameters.Contains(param)) Then
                report.ForgetColumnExpresionsInformation()
                report.ChangeRememberRenreVoSeed()
            End If
        Next
    End Sub

    Friend Function GetParameter(variableName As String) As Parameter
        ' The dashboard's own parameters are checked first. A match found only in the catalog is
        ' appended, so later lookups find it locally. Reading Catalogo may load the catalog.
        Dim result = Parameters.FirstOrDefault(Function(p) p.Key.EsEquivalente(variableName))
        If result IsNot Nothing Then Return result
        Dim param = Catalogo.Parameters.FirstOrDefault(Function(p) p.Key.EsEquivalente(variableName))
        If param IsNot Nothing Then
            Parameters = Parameters.Concat({param})
            Return param
        End If
        Return Nothing
    End Function
#Region "Save"
    Public Function FileContent() As String Implements ISaveable.FileContent
        Try
            ' Any serialization failure surfaces as a SydadexException with a localized message.
            Return Me.SydadexSerialize
        Catch ex As Exception
            Throw New SydadexException(Language.Literals.CouldNotGenerateTheDashboardContent)
        End Try
    End Function

    Public Sub OnBeforeSave() Implements ISaveable.OnBeforeSave
    End Sub

    Public Sub OnAfterSave() Implements ISaveable.OnAfterSave
        AuditDocument("Save")
    End Sub

    Public Function CanSave() As Boolean Implements ICustomSaveable.CanSave
        ' A file location or a save URL is enough; CustomSave uses them in that order.
        Return SaveLocation IsNot Nothing OrElse ReportDefinition?.SaveUrl IsNot Nothing
    End Function

    Public Sub CustomSave() Implements ICustomSaveable.CustomSave

        Dim text = FileContent()
        Dim url = ReportDefinition?.SaveUrl

        If SaveLocation IsNot Nothing Then
            ' Encryption applies only to file saves, and only when a password is set.
            If EncryptionPassword.IsNotNullOrEmpty Then text = text.EncryptWithYamlHeader(EncryptionPassword)

            SaveLocation.WriteText(text)
        Else
            If url IsNot Nothing Then
                Dim container = ReportDefinition


                ' The URL path posts JSON that carries the serialized dashboard, the definition's
                ' name and its parent's full path, and it is not encrypted.
                Dim save As New SaveAnalysisReport With {
                            .Report = text,
                            .Name = container.Name,
                            .Path = container.Parent?.FullPath
                        }
                url.HttpPost(save.SydadexSerialize, MimeType.Json, Nothing)
            Else
                Throw New NotImplementedException
            End If

        End If
    End Sub
#End Region

    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' Counts as documented if it has its own text or any report is documented.
        Return Documentation.IsNotNullOrEmpty OrElse ExtensionsOfReportContainer.AllReportsBase(Me).Any(Function(rep) rep.IsDocumented)
    End Function

    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Documentation
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Documentation = text
    End Sub

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        Return Nothing
    End Function

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        Return Reports
    End Function

    Public Sub RenewGuid()
        Guid = Maths.CreateGuid(8)
    End Sub

    Public Sub OnBeforeSaveAs() Implements ISaveableAs.OnBeforeSaveAs
        RenewGuid()
    End Sub

    Private _IsReloadingCatalog As Boolean
    Public ReadOnly Property IsReloadingCatalog As Boolean
        Get
            Return _IsReloadingCatalog
        End Get
    End Property

    Public Property AllowGrainExpansion As Boolean Implements IDashboard.AllowGrainExpansion

    Public Sub OnReloadStart() Implements ICatalogLoader.OnReloadStart
        ' OnReloadStart and OnReloadFinished bracket a reload so that IsReloadingCatalog reports
        ' True in between.
        _IsReloadingCatalog = True
    End Sub

    Public Sub OnReloadFinished() Implements ICatalogLoader.OnReloadFinished
        _IsReloadingCatalog = False
    End Sub

    Public Function UsedBusinessItems() As IEnumerable(Of IBusinessItem)
        Return ActualReports.SelectMany(Function(report) report.UsedBusinessItems())
    End Function

    Private Sub AuditDocument([event] As String)
        Dim location = ReadLocation
        ' Saves are audited against the file save location; other events use the read location.
        If [event] = "Save" Then location = SaveLocation
        Audit.AuditDocument(Me, location, [event])
    End Sub


End Class
