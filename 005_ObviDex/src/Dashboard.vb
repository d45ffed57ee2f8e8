' Loads, initializes and saves a dashboard document made of reports, parameters and user business
' items over a data catalog. The catalog comes from a cube or a catalog definition, is
' deserialized into a loaded catalog, and is then rebuilt through ReportCatalog into the final
' catalog that the reports use. Reading Catalogo loads it lazily. Catalog changes, user item
' changes and connection settings all go back through RefreshFinalCatalog. Abrir and AbrirAsync
' deserialize a saved document and force initialization. CustomSave writes the document back to a
' file location or posts it to a save URL.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

<ImageAttribute(Images16.DocDashBoard16)> Public Class Dashboard
	Implements ISaveableAs, ISaveableWithoutSaveLocation, ICustomSaveable
	Implements IInitialize
	Implements IDashboard, IContainer(Of IReportBase), IParameterDependent

	Private Shared Extension As FileExtensions = FileExtensions.Dashboard
	''' <summary>
	''' Shared by every instance. AbrirAsync clears it so that InitializeChildren does not run
	''' pending panels inside the background task, and sets it again once the task finishes without
	''' cancellation.
	''' </summary>
	Private Shared EjecutarAlInicializar As Boolean = True

	Sub New()
		' Every constructor chains here, so each dashboard starts with an empty root folder that
		' holds the user business items.
		UserBusinessItemsContainer = New UserBusinessItem() With {.Name = Language.Literals.UserItems, .Guid = "UserBusinessItemsFolder"}
	End Sub

	Sub New(catalog As CatalogDefinition)
		Me.New()
		Me.CatalogDefinition = catalog
	End Sub

	Sub New(catalog As IFileLocation)
		Me.New(New CatalogDefinition(catalog))
	End Sub

	Sub New(catalogo As FileInfo)
		Me.New(catalogo.ToFileLocation())
	End Sub

	Sub New(cube As Cube)
		Me.New()
		Me.Cube = cube
	End Sub

	Public ReadOnly Property FileExtension As FileExtensions
		Get
			Return Extension
		End Get
	End Property

#Region "Catálogo"

	Public Shared Event ImposibleAccederCatalogo(sender As Dashboard, message As String)

	Private _CatalogDefinition As CatalogDefinition
	Private _CatalogGuid As String
	Private _ReportDefinition As ReportDefinition

	''' <summary>
	''' Si se inicializa el Dashboard con un catalogo que contiene errores
	''' se genera un <see cref="SydadexException"/> y la ejecución se detiene  para informar el usuario de porque no pudo leerse el catalogo.
	''' </summary>
	Property CatalogDefinition As CatalogDefinition Implements IDashboard.CatalogDefinition
		Set(value As CatalogDefinition)
			Dim hayQueRecargar As Boolean = False
			' A reload happens only when a catalog is already loaded and the new definition
			' serializes differently from the current one. Before the first load, assigning a
			' definition just stores it.
			If Me._LoadedCatalog IsNot Nothing AndAlso Not value?.SydadexSerialize.IsEqual(Me._CatalogDefinition?.SydadexSerialize) Then hayQueRecargar = True
			Me._CatalogDefinition = value
			If hayQueRecargar Then RecargarCatalogo()
		End Set
		Get
			Return Me._CatalogDefinition
		End Get
	End Property

	Property CatalogGuid As String Implements IDashboard.CatalogGuid
		Set(value As String)
			Me._CatalogGuid = value
		End Set
		Get
			' Once a catalog is loaded, the Guid comes from the live catalog. Before that, the
			' stored value is returned.
			If Me._LoadedCatalog IsNot Nothing Then
				Return Me.Catalogo?.Guid
			Else
				Return Me._CatalogGuid
			End If
		End Get
	End Property

	''' <summary>
	''' Cubo asociado a este dashboard
	''' </summary>
	Public Property Cube As Cube Implements IDashboard.Cube

	Public Property Nombre As String Implements IDashboard.Name, IBaseName.Name
		Get
			' The name always comes from the report definition, so the private setter discards
			' anything assigned to it.
			If ReportDefinition IsNot Nothing Then
				Return ReportDefinition.NameWithoutOrderString
			Else
				Return Language.Literals.NewDocument
			End If
		End Get
		Private Set(value As String)
		End Set
	End Property

	''' <summary>
	''' Se genera si se cambia la manera de guardar el documento
	''' </summary>
	Public Event LocationChanged As EventHandler


	Private Property SaveLocation As IFileLocation Implements ISaveableAs.SaveLocation
		Get
			' Only a location that is also an IFileLocation counts as a save location. Any other
			' location leaves the document to be saved through SaveUrl in CustomSave.
			If ReportDefinition?.Location IsNot Nothing AndAlso TypeOf ReportDefinition.Location Is IFileLocation Then
				Return ReportDefinition.Location
			Else
				Return Nothing
			End If
		End Get
		Set(value As IFileLocation)
			' Replaces the whole definition and keeps the current Guid. Going through the
			' ReportDefinition property raises LocationChanged.
			Dim definition = New ReportDefinition With {.Location = value, .Guid = Guid, .FileName = value?.FileName, .Name = value?.FileNameWithoutExtension}
			ReportDefinition = definition
		End Set
	End Property

	Private ReadOnly Property ReadLocation As IReadableFileLocation Implements ISaveableWithoutSaveLocation.ReadLocation
		Get
			Return ReportDefinition?.Location
		End Get
	End Property

	Property ReportDefinition As ReportDefinition
		Set(value As ReportDefinition)
			Me._ReportDefinition = value
			RaiseEvent LocationChanged(Me, EventArgs.Empty)
		End Set
		Get
			Return Me._ReportDefinition
		End Get
	End Property

	Property Reports As IEnumerable(Of IReportBase) Implements IDashboard.Reports, IContainer(Of IReportBase).Items

	Private Property CommonReports As IEnumerable(Of ICommonReport) Implements ICommonDashboard.CommonReports
		Get
			Return Me.ActualReports
		End Get
		Set(value As IEnumerable(Of ICommonReport))
			Throw New NotImplementedException
		End Set
	End Property

	Public ReadOnly Property ActualReports As IEnumerable(Of Report)
		Get
			Return Me.Reports.ActualReports()
		End Get
	End Property


	Public Function CreateReport() As Report
		' The counter only grows, so names never repeat within a session. For example, after
		' opening a document with 3 reports, InitializeChildren sets the counter to 3 and the next
		' report is named with 4.
		NumReports += 1
		Dim result = New Report(Me) With {.Name = String.Format(Language.Literals.ReportParameter, NumReports)}
		Return result
	End Function

	Public Function NewReport() As Report
		Dim result = CreateReport()
		' Reports may still be Nothing before the first report is added, so EmptyIfNull is used
		' before appending.
		Reports = Reports.EmptyIfNull.Concat({result})
		Return result
	End Function


	''' <summary>
	''' Identifica la instancia de manera única
	''' </summary>
	Property Guid As String = Maths.CreateGuid(8) Implements IDashboard.Guid, IReadLocation.Guid

	''' <summary>
	''' Indica si el dashboard está cargado con un catálogo  leido en modo de sólo lectura
	''' </summary>
	Property IsReadOnly As Boolean

	''' <summary>
	''' Lleva un contador del número de reportes que ha creado el usuario hasta ahora
	''' </summary>
	Private NumReports As Integer = 0

#End Region

#Region "Opciones inicializar"

	''' <summary>
	''' Si es true, el documento se ejecuta automáticamente al abrirlo
	''' </summary>
	Property ExecuteQueriesAutomatically As Boolean = True Implements IDashboard.ExecuteQueriesAutomatically

#End Region

#Region "Formato"

	Property FontProperties As IFontProperties Implements IDashboard.FontProperties
	Property AllowDataInput As Boolean Implements IDashboard.AllowDataInput
	Property Documentation As String Implements IDashboard.Documentation
	Property DefaultChartPalete As ChartPalette = ChartPalette.Office Implements IDashboard.DefaultChartPalete
	Private _ConnectionMode As ConnectionMode = 0
	Private _CustomConnection As IDataSource

#End Region

#Region "Catálogo"

	Dim _FinalCatalog As ICommonCatalog
	Private _LoadedCatalog As ICommonCatalog
	Private CatalogString As String
	Private IsNewCatalogString As Boolean

	Property ShowCatalog As Boolean = True Implements IDashboard.ShowCatalog
	Property ShowSheetsInReportExplorer As Boolean Implements IDashboard.ShowSheetsInReportExplorer

	Function DataSourceActivo() As IDataSource
		' Reading Catalogo can trigger a catalog load, including its error handling.
		Dim item = Me.Catalogo
		If item Is Nothing Then Return Nothing
		Return item.ActiveDataSource
	End Function

	ReadOnly Property Contenido As IEnumerable(Of ICommonBusinessItem)
		Get
			If Catalogo IsNot Nothing Then
				Return Catalogo.Items
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public Shared Function Abrir(reportDefinition As ReportDefinition) As Dashboard
		Dim result As Dashboard
		SessionInformation.Add("Documento abierto",
		                       Sub()
			                       ' The document text is deserialized first. The definition is
			                       ' then attached so that SaveLocation and Nombre resolve, and
			                       ' initialization is forced with error handling so catalog
			                       ' problems show up at open time.
			                       result = reportDefinition?.ReadAllText()?.SydadexDeserialize(Of Dashboard)
			                       result.ReportDefinition = reportDefinition
			                       result.ForceInitialization()
		                       End Sub)
		Return result
	End Function

	Public Shared Async Function AbrirAsync(reportDefinition As ReportDefinition, token As Threading.CancellationToken) As Task(Of Dashboard)
		EjecutarAlInicializar = False
		' Abrir runs on a worker thread. Pending panels are executed only after the await returns,
		' when there is a single report and the open was not cancelled.
		Dim result = Await Task.Run(Function() Dashboard.Abrir(reportDefinition))
		If Not token.IsCancellationRequested() Then
			EjecutarAlInicializar = True
			Dim reportCount = result.ActualReports.Count
			If reportCount = 1 Then
				result.ActualReports.Single.ExecutePendingPanels()
			End If
			Return result
		Else
			Throw New SydadexException(Language.Literals.DashboardOpeningDiscarded)
		End If
	End Function


#Region "Inicializar"

	''' <summary>
	''' Indica si el Dashboard ya fue inicializado.
	''' </summary>
	Friend ReadOnly Property IsInitialized As Boolean

	''' <summary>
	''' Interface-driven initialization does not route catalog errors through
	''' HandleCatalogLoadingErrors.
	''' </summary>
	Private Sub Inicializar() Implements IInitialize.Initialize
		InicializarDespuesDeAbrir(False)
	End Sub

	''' <summary>
	''' Si el dashboard todavía no se inicializó, se inicializa reportando los errores.
	''' Se usa para obtener el resultado inmediatamente al abrirlo.
	''' </summary>
	Private Sub ForceInitialization()
		If Not Me.IsInitialized Then
			InicializarDespuesDeAbrir(True)
		End If
	End Sub

	''' <summary>
	''' Inicializa el dashboard después de abrir sin sobreescribir la sección de negocios generada (<see cref="UserBusinessItems"/>).
	''' </summary>
	Private Sub InicializarDespuesDeAbrir(handleCatalogErrors As Boolean)
		' The cube is initialized before LoadCatalog, which builds a CubeCatalog from it.
		If Not _IsInitialized Then
			Me.Cube?.Initialize()
			Try
				LoadCatalog()
			Catch ex As Exception
				If handleCatalogErrors Then
					HandleCatalogLoadingErrors(ex)
				End If
			End Try
			' A missing catalog is reported only in the error-handling mode, through the same path
			' as a load failure.
			If _FinalCatalog Is Nothing AndAlso handleCatalogErrors Then
				HandleCatalogLoadingErrors(New SydadexException(Language.Literals.ThisReportDoesNotHasCatalogSpecifyTheCatalogInOrderToUseTheReport))
			End If
			InitializeChildren()
		End If
	End Sub

	Private Sub InitializeChildren()
		If Not _IsInitialized Then
			' Without a final catalog, only parent links are set and the dashboard stays
			' uninitialized. The Catalogo setter calls this method again once a catalog is
			' assigned.
			If Me._FinalCatalog Is Nothing Then
				Reports.SetParents(Me)
			Else
				' The report counter is synced with the loaded reports so that new report names
				' continue the numbering.
				NumReports = ActualReports.Count
				Reports.Initialize(Me)
				_IsInitialized = True
				If EjecutarAlInicializar AndAlso
				   ActualReports.Count = 1 Then
					ActualReports.Single.ExecutePendingPanels()
				End If
			End If
		End If
	End Sub

#End Region

#End Region

#Region "Informes"

#Region "Filtro global"

	Property ShowGlobalPredicates As Boolean = True Implements IDashboard.ShowGlobalPredicates

#End Region

#Region "Catálogo"

	Public Event CatalogUpdated As EventHandler

	''' <summary>
	''' Fuerza una recarga del catálogo
	''' Devuelve <c>false</c> si no se pudo recargar.
	''' </summary>
	Public Function RecargarCatalogo()
		Dim result = False
		' Reading Catalogo here may itself load the catalog. The language is captured so it can be
		' restored on the new catalog.
		Dim selectedLanguage = Catalogo.GetSelectedLanguage()
		Dim _Catalogo = Me._FinalCatalog
		' Clearing the final catalog makes the Catalogo getter load again. If loading throws, the
		' previous catalog is put back and the result stays False.
		Me._FinalCatalog = Nothing
		Try
			Dim recargado = Me.Catalogo
			result = True
		Catch ex As Exception
			Me._FinalCatalog = _Catalogo
		End Try
		' Connection settings and language are applied to whichever catalog ended up active,
		' whether new or restored.
		Catalogo.ConnectionMode = ConnectionMode
		Catalogo.CustomConnection = CustomConnection
		Catalogo.SetSelectedLanguage(selectedLanguage)
		RaiseEvent CatalogUpdated(Me, EventArgs.Empty)
		Return result
	End Function

	''' <summary>
	''' Value indicating whether the catalog is stored remotely.
	''' </summary>
	ReadOnly Property EsCatalogoRemoto As Boolean
		Get
			' Any location that is not a FileLocation counts as remote.
			Return TryCast(CatalogDefinition.Location, FileLocation) Is Nothing
		End Get
	End Property

	''' <summary>
	''' Number of query requests
	''' </summary>
	ReadOnly Property ExecutedQueries As Integer
		Get
			' Counts the requests held by every panel across all actual reports.
			Return Me.AllPanels.SelectMany(Function(panel) panel.RenreVoRequests).Count
		End Get
	End Property

	''' <summary>
	''' Connection mode applied to the catalog's data sources.
	''' </summary>
	Property ConnectionMode As ConnectionMode Implements IDashboard.ConnectionMode
		Set(value As ConnectionMode)
			Me._ConnectionMode = value
			' Applied to the catalog immediately only if a final catalog exists. Otherwise
			' RefreshFinalCatalog applies the setting when the catalog is built.
			UpdateDataSourceAlternativo()
		End Set
		Get
			Return Me._ConnectionMode
		End Get
	End Property

	''' <summary>
	''' Alternative connection to use in reports
	''' </summary>
	Property CustomConnection As IDataSource Implements IDashboard.CustomConnection
		Get
			Return Me._CustomConnection
		End Get
		Set(value As IDataSource)
			Me._CustomConnection = value
			UpdateDataSourceAlternativo()
		End Set
	End Property
#End Region

#End Region

#Region "Utilidades"

	''' <summary>
	''' Updates the connection mode and alternative connection of the final catalog.
	''' </summary>
	Public Sub UpdateDataSourceAlternativo()
		' Guarded on the field, not the Catalogo property, so changing connection settings never
		' triggers a catalog load.
		If _FinalCatalog IsNot Nothing Then
			Catalogo.ConnectionMode = Me.ConnectionMode
			Catalogo.CustomConnection = Me.CustomConnection
		End If
	End Sub

	ReadOnly Property FirstReport As Report
		Get
			Return Me.ActualReports.FirstOrDefault()
		End Get
	End Property

	Public ReadOnly Property AllPanels As IEnumerable(Of DataPanel)
		Get
			Return ActualReports.SelectMany(Function(r) r.Panels)
		End Get
	End Property
#End Region

#Region "Parámetros"

	Property Parameters As IEnumerable(Of Parameter) = New Parameter() {} Implements IDashboard.Parameters, IParameterDependent.Parameters

#End Region

#Region "Elementos de negocio de usuario"

	Property UserBusinessItems As IEnumerable(Of UserBusinessItem) Implements IDashboard.UserBusinessItems
		Get
			Return Me.UserBusinessItemsContainer.Items
		End Get
		Set(value As IEnumerable(Of UserBusinessItem))
			' Each item is linked back to this dashboard. The final catalog is then rebuilt,
			' because user business items are part of the ReportCatalog.
			UserBusinessItemsContainer.Items = value.ToList
			UserBusinessItemsContainer.Items.EmptyIfNull.ForEach(AddressOf AssignDashboard)
			OnUserBusinessItemsChanges()
		End Set
	End Property

	Private Sub AssignDashboard(item As UserBusinessItem)
		item.Dashboard = Me
	End Sub

	Private UserBusinessItemsContainer As UserBusinessItem

	Sub OnUserBusinessItemsChanges()
		If _FinalCatalog IsNot Nothing Then
			RefreshFinalCatalog()
		End If
	End Sub

	Private Function NotNullUserBusinessItems() As IEnumerable(Of UserBusinessItem)
		' Treats both null and empty as an empty array so that callers can Concat or copy without
		' checks.
		If UserBusinessItems.IsNullOrEmpty Then
			Return New UserBusinessItem() {}
		Else
			Return UserBusinessItems
		End If
	End Function

	Sub AddUserBusinessItem(o As UserBusinessItem)
		UserBusinessItems = NotNullUserBusinessItems.Concat({o})
	End Sub

	Sub InsertUserBusinessItem(o As UserBusinessItem, posicion As UserBusinessItem)
		Dim list = NotNullUserBusinessItems().ToList()
		' When the reference item is not found, IndexOf gives -1 and the new item goes to position
		' 0. With [A, B] and reference A, the result is [A, new, B].
		list.Insert(list.IndexOf(posicion) + 1, o)
		UserBusinessItems = list
	End Sub

	Function AllUserBusinessItems() As List(Of UserBusinessItem)
		Dim NotNullUserBusinessItems = Me.NotNullUserBusinessItems()
		' Flattens the whole item tree recursively, so nested items are included.
		Return NotNullUserBusinessItems.AllRecursive(Function(bi As ICommonBusinessItem) bi.Items).ToList
	End Function

	Sub RemoveIfExistsUserBusinessItem(userBusinessItem As UserBusinessItem)
		If AllUserBusinessItems.Contains(userBusinessItem) Then
			If UserBusinessItems.Contains(userBusinessItem) Then
				' Top-level removal goes through the UserBusinessItems setter, which relinks the
				' items and rebuilds the final catalog.
				UserBusinessItems = UserBusinessItems.Except({userBusinessItem})
			Else
				For Each itm In AllUserBusinessItems()
					If itm.Items?.Contains(userBusinessItem) Then
						' A nested item is removed only from the first parent that holds it, by
						' replacing that parent's item list.
						itm.Items = itm.Items.Where(Function(i) i IsNot userBusinessItem).ToList
						Exit For
					End If
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Devuelve las variables definidas empleadas en los paneles indicados.
	''' Se podrá usar en el filtro global.
	''' </summary>
	Function VariablesQueUsa(panels As IEnumerable(Of DataPanel)) As IEnumerable(Of String)
		Dim result As IEnumerable(Of String)
		' Only panels with a query contribute. With none, an empty result is returned without
		' touching Catalogo, so no catalog load is triggered.
		Dim panelsWithQuery = panels.Where(Function(panel) panel.Consulta IsNot Nothing).Select(Function(panel) panel).ToList
		If panelsWithQuery.Count > 0 Then
			result = Me.Catalogo.SqlVariablesIn(panelsWithQuery)
		Else
			result = New String() {}
		End If
		Return result
	End Function


#End Region

#Region "Preguntar parámetros"

	Public Event NecesitaEstablecerParametros(report As Report)

	''' <summary>
	''' Invoked when some variable changes to ask for parameters.
	''' </summary>
	''' <param name="report">Report</param>
	Friend Sub RaisePreguntarParametrosSiDebe(report As Report)
		' ToList forces the iterator to run to the end, so any catalog parameters it adds to
		' Parameters are added before the check.
		If (Me.ParametrosQueUsa(report).ToList().Any(Function(param) Not param.IsAssigned)) Then
			RaiseEvent NecesitaEstablecerParametros(report)
		End If
	End Sub

#End Region

	''' <summary>
	''' Posible modificación en los parámetros
	''' </summary>
	Friend Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements IParameterDependent.OnParametersUpdated
		For Each rpt In ActualReports
			Dim parametros = Me.ParametrosQueUsa(rpt)
			' Only reports using an updated parameter drop their cached column expression
			' information and change their request seed.
			If parametros.Any(Function(param) updatedParameters.Contains(param)) Then
				rpt.ForgetColumnExpresionsInformation()
				rpt.ChangeRememberRenreVoSeed()
			End If
		Next
	End Sub

	Function ParametrosQueUsa(report As Report) As IEnumerable(Of Parameter)
		Return ParametrosQueUsa(report.Panels)
	End Function

	Private Iterator Function ParametrosQueUsa(panels As IEnumerable(Of DataPanel)) As IEnumerable(Of Parameter)
		For Each key In VariablesQueUsa(panels)
			' Dashboard parameters take priority. A variable found only in the catalog is added to
			' Parameters as it is yielded. Because this is an iterator, that addition happens only
			' when the sequence is enumerated.
			Dim param = Me.Parameters.FirstOrDefault(Function(p) p.Key.EsEquivalente(key))
			If param IsNot Nothing Then
				Yield param
			Else
				Dim catalogParam = Me.Catalogo.Parameters.FirstOrDefault(Function(p) p.Key.EsEquivalente(key))
				If catalogParam IsNot Nothing Then
					Me.Parameters = Me.Parameters.Concat({catalogParam})
					Yield catalogParam
				End If
			End If
		Next
	End Function

#Region "Guardar"

	''' <summary>
	''' Genera el contenido del archivo xml con las propiedades del dashboard
	''' </summary>
	Public Function FileContent() As String
		Try
			Return Me.SydadexSerialize()
		Catch ex As Exception
			Throw New SydadexException(Language.Literals.CouldNotGenerateTheDashboardContent)
		End Try
	End Function

	Public Sub OnBeforeSave() Implements ISydadexDocument.OnBeforeSave
	End Sub


	Public Sub OnAfterSave() Implements ISydadexDocument.OnAfterSave
	End Sub

	''' <summary>
	''' If the document can be saved so that it can be implemented the ISaveable functionality
	''' <see cref="ISaveable"/>
	''' </summary>
	Public Function CanSave() As Boolean Implements ISydadexDocument.CanSave
		' Mirrors the branches of CustomSave: a file save location, or otherwise a save URL.
		Return (SaveLocation IsNot Nothing OrElse
			ReportDefinition?.SaveUrl IsNot Nothing)
	End Function

	Public Sub CustomSave() Implements ISydadexDocument.CustomSave
		Dim content = FileContent()
		Dim url = ReportDefinition?.SaveUrl
		' A file location wins over the URL. Posting sends the serialized content wrapped with the
		' definition's name and its parent's full path.
		If SaveLocation IsNot Nothing Then
			SaveLocation.WriteText(content, Nothing)
		ElseIf url IsNot Nothing Then
			Dim rep = ReportDefinition
			Dim action As New SaveAnalysisReport With {.Report = content, .Name = rep.Name, .Path = rep.Parent?.FullPath}
			url.Post(action.SydadexSerialize)
		Else
			Throw New NotImplementedException()
		End If
	End Sub

#End Region

#Region "Documentación"

	Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
		' A dashboard counts as documented if its own text is set or any of its reports is
		' documented.
		Return Documentation.IsNotNullOrEmpty OrElse
			Me.AllReportsBase().Any(Function(rep) rep.IsDocumented())
	End Function

	Public Function ReadDocumentation() As String Implements IDocumented.ReadDocumentation
		Return Documentation
	End Function

	Public Sub WriteDocumentation(text As String) Implements IDocumented.WriteDocumentation
		Documentation = text
	End Sub

	Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DirectParent
		Return Nothing
	End Function

	Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
		Return Me.Reports
	End Function

	Public Sub RenewGuid()
		Me.Guid = Maths.CreateGuid(8)
	End Sub


#End Region

	''' <summary>
	''' Necesario indicar que debe cambiar el Guid en las copias del archivo (SaveAs)
	''' </summary>
	Public Sub OnBeforeSaveAs() Implements ISaveableAs.OnBeforeSaveAs
		' A copy saved under a new location gets a fresh Guid, so the copy and the original do not
		' share an identity.
		Me.RenewGuid()
	End Sub

	Private Sub ReadCatalogString()
		CatalogString = CatalogDefinition.ReadAllText()
		' Marks the text as freshly read, so the next LoadCatalog uses it without reading the
		' definition again.
		IsNewCatalogString = True
	End Sub

	Private Sub HandleCatalogLoadingErrors(ex As Exception)
		' The definition is re-read first. ImposibleAccederCatalogo handlers may then change
		' CatalogDefinition. If the localizator is unchanged, the original error is rethrown.
		' Otherwise loading is retried, which can recurse back here on failure.
		RecargarCatalogoSiDebe()
		Dim cat = Me.CatalogDefinition
		RaiseEvent ImposibleAccederCatalogo(Me, ex.Message)
		If cat?.Localizator = CatalogDefinition.Localizator Then
			Throw ex
		Else
			LoadCatalogHandlingErrors()
		End If
	End Sub

	Private Sub LoadCatalog()
		Try
			' The loaded catalog is cleared first, so the Finally block rebuilds the final catalog
			' only if this attempt produced a catalog.
			Me._LoadedCatalog = Nothing
			' A cube takes precedence over a catalog definition.
			If Cube IsNot Nothing Then
				Me._LoadedCatalog = New CubeCatalog(Cube)
			ElseIf CatalogDefinition IsNot Nothing Then
				If Not IsNewCatalogString Then
					ReadCatalogString()
				End If
				Me._LoadedCatalog = CatalogString.SydadexDeserialize(Of ICommonCatalog)()
				IsNewCatalogString = False
			End If
		Catch ex As Exception
			' The failure is passed to HandleReadCatalogErrors together with the definition's
			' location. Callers such as InicializarDespuesDeAbrir catch exceptions that come out
			' of LoadCatalog.
			ex.HandleReadCatalogErrors(Me.CatalogDefinition?.Location)
		Finally
			If _LoadedCatalog IsNot Nothing Then RefreshFinalCatalog()
		End Try
	End Sub

	Private Sub LoadCatalogHandlingErrors()
		Try
			LoadCatalog()
		Catch ex As Exception
			HandleCatalogLoadingErrors(ex)
		End Try
	End Sub

	Private Sub RefreshFinalCatalog()
		Dim sesion = SessionInformation.Add(NameOf(RefreshFinalCatalog))
		' Wraps the loaded catalog with this dashboard and round-trips it through serialization,
		' so the final catalog is a separate object from the loaded one. Each step is recorded in
		' SessionInformation.
		Dim reportCatalog As New ReportCatalog(Me, Me._LoadedCatalog)
		Dim serializedCatalog As String = Nothing
		SessionInformation.Add("Serializing", Sub() serializedCatalog = reportCatalog.SydadexSerialize())
		SessionInformation.Add("Deserializing", Sub() Me._FinalCatalog = serializedCatalog.SydadexDeserialize(Of ICommonCatalog)())
		' Adds only the catalog parameters that are new, keeping values the dashboard already
		' holds. Reports are then told about the new catalog, and connection settings are
		' reapplied.
		Me.Parameters = Me.Parameters.ConcatOnlyNews(Me._FinalCatalog?.Parameters)
		Me.ActualReports.ForEach(Sub(rpt) rpt.UpdateCatalogOnChildren())
		UpdateDataSourceAlternativo()
		sesion.EndTime = DateTime.Now
	End Sub


	Property Catalogo As ICommonCatalog
		Get
			' Lazy load: the first read loads the catalog and may raise ImposibleAccederCatalogo
			' or rethrow a load error.
			If _FinalCatalog Is Nothing Then LoadCatalogHandlingErrors()
			Return Me._FinalCatalog
		End Get
		Set(value As ICommonCatalog)
			' The assigned catalog becomes the loaded catalog and is rebuilt into a new final
			' catalog. If reports were waiting for a catalog, they are initialized now.
			If value IsNot _FinalCatalog Then
				Me._LoadedCatalog = value
				Me.RefreshFinalCatalog()
				If Not _IsInitialized Then InitializeChildren()
			End If
		End Set
	End Property

	Public Sub RecargarCatalogoSiDebe()
		Dim catActual = _FinalCatalog
		Dim catString = Me.CatalogString
		Try
			ReadCatalogString()
			' A full reload, logged in SessionInformation, happens only when the definition text
			' differs from the previously read text.
			If catString <> Me.CatalogString Then
				SessionInformation.Add("Recargar catálogo", AddressOf RecargarCatalogo)
			End If
		Catch ex As Exception
			' On a read failure, the previous catalog and text are restored. The flag is cleared
			' so the next LoadCatalog reads the definition again.
			Me._FinalCatalog = catActual
			Me.CatalogString = catString
			Me.IsNewCatalogString = False
		End Try
	End Sub
End Class
