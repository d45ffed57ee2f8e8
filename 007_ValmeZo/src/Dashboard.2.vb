' Holds one dashboard document: its reports, parameters, user business items and the catalog they
' query, plus how the document is opened, initialized and saved. The catalog is resolved lazily:
' LoadCatalog builds _LoadedCatalog from a Cube or from the CatalogDefinition text, and
' RefreshFinalCatalog wraps it with this dashboard into the _FinalCatalog that Catalogo exposes.
' Initialization loads the catalog first and only then initializes the reports, so they see the
' final catalog and its parameters. Connection mode, custom connection and the selected language
' are pushed into every new final catalog. Saving writes the serialized dashboard to a file
' location or posts it to a URL.
Imports System.IO
Imports ValmeZo.Fonts
Imports ValmeZo.Language
Imports Sydadex.Sql

<Image(Images16.Document)>
Public Class Dashboard
    Implements ISaveableAs
    Implements ISaveableWithoutSaveLocation
    Implements ICustomSaveable
    Implements Sql.IInitialize
    Implements IDashboard
    Implements IContainer(Of IReportBase)
    Implements IParameterDependent


    ''' <summary>
    ''' Shared defaults: every dashboard uses the same extension, and the initial execution after
    ''' initialization is on unless AbrirAsync turns it off.
    ''' </summary>
    Shared Sub New()
        Extension = FileExtensions.rep
        EjecutarAlInicializar = True
    End Sub

    Public Shared Extension As FileExtensions

    Public ReadOnly Property FileExtension As FileExtensions Implements ISaveableAs.FileExtension
        Get
            Return Extension
        End Get
    End Property

    ''' <summary>
    ''' Each new dashboard starts with a fresh value from CreateGuid; RenewGuid replaces it before a
    ''' save-as.
    ''' </summary>
    Public Property Guid As String = Sql.Maths.CreateGuid(8) Implements IDashboard.Guid


#Region "IBasedOnDefaultEncryptionPassword"

    Public Property EncryptionPassword As String Implements IBasedOnDefaultEncryptionPassword.EncryptionPassword


#End Region


    Public Function FileContent() As String Implements ISaveable.FileContent
        Try
            ' Serialization failures are rethrown as a SydadexException with a localized message.
            Return Me.SydadexSerialize
        Catch ex As Exception
            Throw New SydadexException(Language.Literals.CouldNotGenerateTheDashboardContent)
        End Try
    End Function


    Public Property IsReadOnly As Boolean Implements IDashboard.IsReadOnly


    Public Property ExecuteQueriesAutomatically As Boolean = True Implements IDashboard.ExecuteQueriesAutomatically


    Public Property FontProperties As IFontProperties Implements IDashboard.FontProperties


    Private _AdmiteDataInput As Boolean

    Public Property AllowDataInput As Boolean
        Get
            Return _AdmiteDataInput
        End Get
        Set(ByVal value As Boolean)
            _AdmiteDataInput = value
        End Set
    End Property


    Public Property Documentation As String Implements IDashboard.Documentation


    Public Property DefaultChartPalete As ChartPalette = ChartPalette.Office


    Private _CatalogDefinition As CatalogDefinition
    Private _CatalogGuid As String
    Private _LoadedCatalog As ICommonCatalog
    Private _FinalCatalog As ICommonCatalog
    Private CatalogString As String
    Private IsNewCatalogString As Boolean

    Public Property CatalogDefinition As CatalogDefinition
        Set(ByVal value As CatalogDefinition)
            ' A reload is only considered once a catalog has been loaded; before that the new
            ' definition is just stored and used by the first LoadCatalog.
            Dim hayCambios As Boolean = False
            If _LoadedCatalog IsNot Nothing Then
                ' Definitions are compared by their serialized text, so an equal but distinct
                ' object does not reload. When value is Nothing the nullable result makes the If
                ' false, so clearing the definition never reloads.
                If Not value?.SydadexSerialize.IsEqual(_CatalogDefinition?.SydadexSerialize) Then hayCambios = True
            End If
            _CatalogDefinition = value
            If hayCambios Then RecargarCatalogo()
        End Set
        Get
            Return _CatalogDefinition
        End Get
    End Property

    Public Property CatalogGuid As String Implements IDashboard.CatalogGuid
        Set(ByVal value As String)
            _CatalogGuid = value
        End Set
        Get
            ' After a load the catalog's own Guid wins over the stored value.
            If _LoadedCatalog IsNot Nothing Then
                Return Catalogo?.Guid
            Else
                Return _CatalogGuid
            End If
        End Get
    End Property


    Public Property Cube As Cube


#Region "Nombre"

    Public Property Nombre As String Implements IDocumentableTreeItem.Name
        Get
            ' Falls back to the localized new-document literal until a ReportDefinition exists.
            Return If(ReportDefinition IsNot Nothing, ReportDefinition.NameWithoutOrderString, Language.Literals.NewDocument)
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Event LocationChanged As EventHandler Implements IHaveLocation.LocationChanged

    Private Property SaveLocation As IFileLocation Implements ISaveableAs.SaveLocation
        Get
            Return TryCast(ReportDefinition?.Location, IFileLocation)
        End Get
        Set(ByVal value As IFileLocation)
            ' Replaces the whole definition, carrying this dashboard's Guid and the file names, so
            ' LocationChanged is raised through the ReportDefinition setter.
            ReportDefinition = CreateReportDefinition(value)
        End Set
    End Property

    Friend Function CreateReportDefinition(ByVal location As IFileLocation) As ReportDefinition
        Return New ReportDefinition With {
            .Location = location,
            .Guid = Me.Guid,
            .FileName = If(location Is Nothing, Nothing, location.FileName),
            .Name = If(location Is Nothing, Nothing, location.FileNameWithoutExtension())
        }
    End Function


    Private ReadOnly Property ReadLocation As IReadableFileLocation Implements ISaveableWithoutSaveLocation.ReadLocation
        Get
            Return ReportDefinition?.Location
        End Get
    End Property

    Private _ReportDefinition As ReportDefinition

    Public Property ReportDefinition As ReportDefinition
        Set(ByVal value As ReportDefinition)
            _ReportDefinition = value
            ' Raised on every assignment, even when the location is unchanged.
            RaiseEvent LocationChanged(Me, EventArgs.Empty)
        End Set
        Get
            Return _ReportDefinition
        End Get
    End Property

#End Region


    Public Property Reports As IEnumerable(Of IReportBase) Implements IContainer(Of IReportBase).Items


    Public ReadOnly Property ActualReports As IEnumerable(Of Report)
        Get
            Return Reports.ActualReports()
        End Get
    End Property


    Public Function CreateReport() As Report _
        Implements IReportContainer.CreateReport
        ' Only numbers and creates the report; it is not added to Reports. InitializeChildren
        ' syncs NumReports with the existing count, so with 3 reports the next name uses 4.
        NumReports += 1
        Return New Report(Me) With {.Name = String.Format(Language.Literals.ReportParameter, NumReports)}
    End Function

    Public Function NewReport() As Report _
        Implements IReportContainer.NewReport
        Dim Rep As Report = Me.CreateReport()
        ' Reports is replaced by a new sequence with the report appended, treating a missing list
        ' as empty.
        Me.Reports = Me.Reports.EmptyIfNull.Concat({Rep})
        Return Rep
    End Function

    Public Sub New()
        ' Root folder for user business items; every constructor chains here, so the container
        ' always exists before UserBusinessItems is set.
        UserBusinessItemsContainer = New UserBusinessItem With {.Name = Language.Literals.UserItems, .Guid = "UserBusinessItemsFolder"}
    End Sub

    Public Sub New(ByVal catalog As CatalogDefinition)
        Me.New
        ' Goes through the property, but no catalog is loaded yet, so this only stores the
        ' definition.
        Me.CatalogDefinition = catalog
    End Sub

    Public Sub New(ByVal catalog As IFileLocation)
        Me.New(New CatalogDefinition(catalog))
    End Sub

    Public Sub New(ByVal catalogo As FileInfo)
        Me.New(catalogo.ToFileLocation)
    End Sub

    Public Sub New(ByVal cube As Cube)
        Me.New
        ' A cube takes precedence over any CatalogDefinition when the catalog is loaded.
        Me.Cube = cube
    End Sub


    Private Sub ReadCatalogString()
        CatalogString = CatalogDefinition.ReadAllText()
        ' Marks the text as fresh so the next LoadCatalog uses it instead of reading the file
        ' again.
        IsNewCatalogString = True
    End Sub

    Private Sub LoadCatalog()
        SessionInformation.Add("Cargar catálogo",
            Sub()
                Try
                    ' Cleared first so that a failed load leaves no catalog and the Finally block
                    ' skips the refresh.
                    _LoadedCatalog = Nothing
                    If Cube IsNot Nothing Then
                        _LoadedCatalog = New CubeCatalog(Cube)
                    ElseIf CatalogDefinition IsNot Nothing Then
                        ' Text already read by RecargarCatalogoSiDebe is used once; afterwards the
                        ' flag is cleared and later loads read the file again.
                        If Not IsNewCatalogString Then
                            ReadCatalogString()
                        End If
                        _LoadedCatalog = SydadexDeserialize(Of ICommonCatalog)(CatalogString)
                        IsNewCatalogString = False
                    End If
                Catch ex As Exception
                    ' Wraps any failure with the catalog location and file name.
                    Throw New ReadingCatalogException(ex, CatalogDefinition?.Location, CatalogDefinition?.FileName)
                Finally
                    ' Runs on success even though the Try block may be left by the rethrow above;
                    ' only a loaded catalog is refreshed.
                    If _LoadedCatalog IsNot Nothing Then RefreshFinalCatalog()
                End Try
            End Sub)
    End Sub

    Private Sub HandleCatalogLoadingErrors(ex As Exception)

        '1) Puede que se haya abierto la previa de un informe, se guardó, se creó un catálogo con él, y ahora buscamos el informe anterior, que se cerró.
        RecargarCatalogoSiDebe()
        ' Captured after the reread so the comparison below only detects changes made by
        ' ImposibleAccederCatalogo handlers.
        Dim CatalogoPrevio As CatalogDefinition = Me.CatalogDefinition
        RaiseEvent ImposibleAccederCatalogo(Me, ex)

        ' If no handler pointed the dashboard at another catalog, the error is final; otherwise
        ' loading is retried, which can again come back here if the new catalog also fails.
        If CatalogoPrevio?.Localizator() = Me.CatalogDefinition.Localizator() Then
            Throw ex
        Else
            LoadCatalogHandlingErrors()
        End If

    End Sub

    Private Sub LoadCatalogHandlingErrors()
        Try
            LoadCatalog()
        Catch ex As Exception
            HandleCatalogLoadingErrors(ex)
        End Try
    End Sub


    Private Sub RefreshFinalCatalog()

        Dim Informacion As SessionInformationItem = SessionInformation.Add("RefreshFinalCatalog")

        ' The final catalog combines this dashboard with the loaded catalog.
        Dim ReportCatalog As New ReportCatalog(Me, _LoadedCatalog)

        Dim ReportCatalogString As String = Nothing
        ' The ReportCatalog is serialized and the text deserialized, so _FinalCatalog is an
        ' ICommonCatalog rebuilt from text rather than the ReportCatalog object itself.
        SessionInformation.Add("SerializingCatalog", Sub() ReportCatalogString = ReportCatalog.SydadexSerialize)
        SessionInformation.Add("DeserializingCatalog", Sub() _FinalCatalog = ReportCatalogString.SydadexDeserialize(Of ICommonCatalog))

        ' Catalog parameters are merged into the dashboard's list through ConcatOnlyNews.
        Parameters = Parameters.ConcatOnlyNews(_FinalCatalog?.Parameters)

        ' Reports and their children are told about the new catalog, then the connection settings
        ' are reapplied to it.
        ActualReports.ForEach(Sub(report) report.UpdateCatalogOnChildren())
        UpdateDataSourceAlternativo()

        Informacion.EndTime = DateTime.Now

    End Sub


    Public Property Catalogo As ICommonCatalog
        Get
            ' Lazy load on first access; with errors handled this can raise
            ' ImposibleAccederCatalogo or throw.
            If _FinalCatalog Is Nothing Then LoadCatalogHandlingErrors()
            Return _FinalCatalog
        End Get
        Set(ByVal value As ICommonCatalog)
            ' The assigned catalog becomes the loaded one and is rewrapped, so _FinalCatalog ends
            ' up a different instance from value.
            If value IsNot _FinalCatalog Then
                _LoadedCatalog = value
                RefreshFinalCatalog()
                ' A dashboard whose initialization stopped for lack of a catalog finishes it here.
                If Not _IsInitialized Then InitializeChildren()
            End If
        End Set
    End Property


    Public Sub RecargarCatalogoSiDebe()
        Dim CatalogoPrevio As ICommonCatalog = _FinalCatalog
        Dim CatalogStringPrevio As String = CatalogString
        Try
            ReadCatalogString()
            ' Reloads only when the file text changed; ReadCatalogString left the flag set, so the
            ' reload uses the text just read.
            If CatalogStringPrevio <> CatalogString Then
                SessionInformation.Add("Recargar catálogo", Sub() RecargarCatalogo())
            End If
        Catch ex As Exception
            ' On a read failure the previous catalog and text are restored and the flag cleared.
            _FinalCatalog = CatalogoPrevio
            CatalogString = CatalogStringPrevio
            IsNewCatalogString = False
        End Try
    End Sub


    Public ReadOnly Property EsCatalogoRemoto As Boolean
        Get
            ' Any location that is not a FileLocation, including none, counts as remote.
            Return TryCast(CatalogDefinition.Location, FileLocation) Is Nothing
        End Get
    End Property


    Public ReadOnly Property ExecutedQueries As Integer
        Get
            ' Counts the RenreVoRequests entries across every panel of every actual report.
            Return AllPanels.SelectMany(Function(panel) panel.RenreVoRequests).Count
        End Get
    End Property


    Private _ConnectionMode As ConnectionMode = ConnectionMode.Default

    Public Property ConnectionMode As ConnectionMode Implements IDashboard.ConnectionMode
        Get
            Return _ConnectionMode
        End Get
        Set(ByVal value As ConnectionMode)
            _ConnectionMode = value
            ' Both connection setters push the value into the catalog only when one is already
            ' built; otherwise RefreshFinalCatalog applies it later.
            UpdateDataSourceAlternativo()
        End Set
    End Property

    Private _CustomConnection As IDataSource

    Public Property CustomConnection As IDataSource Implements IDashboard.CustomConnection
        Get
            Return _CustomConnection
        End Get
        Set(ByVal value As IDataSource)
            _CustomConnection = value
            UpdateDataSourceAlternativo()
        End Set
    End Property


    Public Function DataSourceActivo() As IDataSource Implements IDashboard.ActiveDataSource
        ' Reading Catalogo may trigger the catalog load.
        Dim C As ICommonCatalog = Catalogo
        Return If(C Is Nothing, Nothing, C.ActiveDataSource)
    End Function


#Region "Contenido"

    Public ReadOnly Property Contenido As IEnumerable(Of ICommonBusinessItem) Implements ICatalogWrapper.Items
        Get
            Return If(Catalogo IsNot Nothing, Catalogo.Items, Nothing)
        End Get
    End Property

#End Region

#Region "Abrir dashboard"


    Public Shared Function Abrir(ByVal reportDefinition As ReportDefinition) As Dashboard
        Dim Dashboard As Dashboard = Nothing
        SessionInformation.Add("Documento abierto",
            Sub()
                ' Reading the document is recorded as a session step; the result is taken out of
                ' the lambda through the captured variable.
                Dashboard = reportDefinition.ReadDocument()
            End Sub)
        Return Dashboard
    End Function

    Public Shared Async Function AbrirAsync(ByVal reportDefinition As ReportDefinition, ByVal token As Threading.CancellationToken) As Task(Of Dashboard)
        ' Turned off while opening so initialization does not start the initial execution inside
        ' Task.Run; the Finally restores it even if opening fails. As a shared field, the change
        ' applies to any dashboard initializing meanwhile.
        EjecutarAlInicializar = False
        Dim Documento As Dashboard
        Try
            Documento = Await Task.Run(Function() Abrir(reportDefinition))
        Finally
            EjecutarAlInicializar = True
        End Try
        ' Cancellation is checked only after the document has been opened; a cancelled open throws
        ' and discards it.
        If token.IsCancellationRequested Then Throw New SydadexException(Language.Literals.DashboardOpeningDiscarded)
        ' The initial execution skipped above is run here, under the same one-report rule as
        ' InitializeChildren.
        If Documento.ActualReports.Count = 1 Then Documento.ActualReports.Single.ExecutePendingPanels()
        Return Documento
    End Function


    ''' <summary>
    ''' Shared event raised when the catalog cannot be loaded; a handler may change
    ''' CatalogDefinition so that loading is retried.
    ''' </summary>
    Public Shared Event ImposibleAccederCatalogo(ByVal sender As Object, ByVal exception As Exception)

    ''' <summary>
    ''' Indica si una vez abierto el documento se debe inicializar el documento automáticamente o no.
    ''' </summary>
    Public Shared EjecutarAlInicializar As Boolean

#End Region


#Region "Inicializar"

    ''' <summary>
    ''' Read-only auto-property, so initialization sets its backing field _IsInitialized directly.
    ''' </summary>
    Friend ReadOnly Property IsInitialized As Boolean

    Public Overridable Function HasToInitialize() As Boolean Implements Sql.IInitialize.HasToInitialize
        Return True
    End Function

    Public Sub Initialize() Implements Sql.IInitialize.Initialize
        ' Normal initialization ignores catalog load errors, leaving an uncatalogued dashboard
        ' with parented reports only.
        If HasToInitialize() Then InicializarDespuesDeAbrir(False)
    End Sub

    ''' <summary>
    ''' Se fuerza la inicialización del dashboard, por ejemplo cuando cambia el catálogo.
    ''' </summary>
    Friend Sub ForceInitialization()
        ' Forced initialization sends load errors and a missing catalog to
        ' HandleCatalogLoadingErrors.
        If Not IsInitialized Then InicializarDespuesDeAbrir(True)
    End Sub


    Private Sub InicializarDespuesDeAbrir(handleCatalogErrors As Boolean)
        If Not _IsInitialized Then
            SessionInformation.Add("Inicializar dashboard",
                Sub()

                    ' The cube is initialized before LoadCatalog wraps it in a CubeCatalog.
                    Cube?.Initialize()

                    Try
                        LoadCatalog()
                    Catch ex As Exception
                        If handleCatalogErrors Then HandleCatalogLoadingErrors(ex)
                    End Try

                    ' A load that raised no error may still produce no catalog, for example with
                    ' neither cube nor definition.
                    If _FinalCatalog Is Nothing AndAlso handleCatalogErrors Then
                        'Se sale del informe informando con un mensaje de error
                        HandleCatalogLoadingErrors(New SydadexException(Language.Literals.ThisReportDoesNotHasCatalogSpecifyTheCatalogInOrderToUseTheReport))
                    End If

                    SessionInformation.Add("Inicializar informe", Sub() InitializeChildren())

                End Sub)
        End If
    End Sub

    Private Sub InitializeChildren()

        If Not _IsInitialized Then

            ' Without a catalog the reports only get their parent, and _IsInitialized stays False
            ' so the Catalogo setter or ForceInitialization can complete it later.
            If _FinalCatalog Is Nothing Then
                Reports.SetParents(Me)
            Else

                NumReports = ActualReports.Count
                Reports.Initialize(Me)

                'Esto hay que hacerlo al final para que se actualicen primero los CRS del resto de los informes, y se suscriban a los parámetros antes de cargarlo.
                'Si no la carga en los informes posteriores se precipita

                _IsInitialized = True

                ' Runs only for a single-report dashboard and only while EjecutarAlInicializar is
                ' on.
                If EjecutarAlInicializar AndAlso ActualReports.Count = 1 Then SessionInformation.Add("Ejecución inicial",
                                                                                                     Sub()
                                                                                                         ActualReports.Single.ExecutePendingPanels()
                                                                                                     End Sub)
            End If

        End If

    End Sub
#End Region

    Private _MostrarFiltrosGlobales As Boolean = True

    Public Property ShowGlobalPredicates As Boolean Implements IDashboard.ShowGlobalPredicates
        Get
            Return _MostrarFiltrosGlobales
        End Get
        Set(ByVal value As Boolean)
            _MostrarFiltrosGlobales = value
        End Set
    End Property


    Public Property ShowCatalog As Boolean = True Implements ISupportsShowCatalog.ShowCatalog

    Public Property ShowSheetsInReportExplorer As Boolean Implements ISupportsShowCatalog.ShowSheetsInReportExplorer


    Public Event CatalogUpdated As EventHandler Implements IDashboard.CatalogUpdateHandler

    Public Function RecargarCatalogo() As Object Implements IDashboard.CatalogUpdate
        Dim Error_de_obtencion_de_catalogo As Boolean = False
        ' The language is kept from the current catalog so the rebuilt one can be switched back to
        ' it; reading Catalogo here may itself load it.
        Dim LenguajeSeleccionadoPrevio As Languages = Catalogo.GetSelectedLanguage
        Dim Previo As ICommonCatalog = _FinalCatalog
        ' Clearing the final catalog makes the Catalogo getter reload it; if that throws, the
        ' previous catalog is put back.
        _FinalCatalog = Nothing
        Try
            Dim C As ICommonCatalog = Catalogo
            Error_de_obtencion_de_catalogo = True
        Catch ex As Exception
            _FinalCatalog = Previo
        End Try
        ' Connection settings and language are reapplied to whichever catalog is current
        ' afterwards.
        Catalogo.ConnectionMode = Me.ConnectionMode
        Catalogo.CustomConnection = Me.CustomConnection

        Catalogo.SetSelectedLanguage(LenguajeSeleccionadoPrevio)

        RaiseEvent CatalogUpdated(Me, EventArgs.Empty)
        Return Error_de_obtencion_de_catalogo

    End Function


    Public Sub UpdateDataSourceAlternativo()
        If _FinalCatalog IsNot Nothing Then
            Catalogo.ConnectionMode = Me.ConnectionMode
            Catalogo.CustomConnection = Me.CustomConnection
        End If
    End Sub


    Public ReadOnly Property FirstReport As Report
        Get
            Return ActualReports.FirstOrDefault
        End Get
    End Property

    Public ReadOnly Property AllPanels As IEnumerable(Of DataPanel)
        Get
            Return ActualReports.SelectMany(Function(r) r.Panels)
        End Get
    End Property


    Public Event NecesitaEstablecerParametros(ByVal sender As Object)

    Friend Sub RaisePreguntarParametrosSiDebe(ByVal report As Report)
        ' ToList enumerates all parameters first, so every catalog parameter gets copied into
        ' Parameters before the check.
        If ParametrosQueUsa(report).ToList.Any(Function(param) Not param.IsAssigned) Then
            RaiseEvent NecesitaEstablecerParametros(report)
        End If
    End Sub

    Friend Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements IParameterDependent.OnParametersUpdated

        For Each report In ActualReports
            'si el parámetro lo usa el informe, se establece solo respecto a este campo
            If ParametrosQueUsa(report).Any(Function(param) updatedParameters.Contains(param)) Then
                'se fuerza un rearme de todo el informe, con todos sus paneles
                report.ForgetColumnExpresionsInformation()
                report.ChangeRememberRenreVoSeed()
            End If
        Next

    End Sub


    Public Function ParametrosQueUsa(ByVal report As Report) As IEnumerable(Of Parameter)
        Return ParametrosQueUsa(report.Panels)
    End Function

    Public Function VariablesQueUsa(ByVal panels As IEnumerable(Of DataPanel)) As IEnumerable(Of String)
        ' Only panels with a query count; with none the catalog is not consulted, so it is not
        ' loaded.
        Dim Paneles As List(Of DataPanel) = (From panel In panels Where panel.Consulta IsNot Nothing Select panel).ToList
        Return If(Paneles.Count > 0, Catalogo.SqlVariablesIn(Paneles), {})
    End Function


    ''' <summary>
    ''' Lazy iterator with a side effect: each catalog parameter found while enumerating is appended
    ''' to Parameters, and only as far as the caller enumerates.
    ''' </summary>
    Private Iterator Function ParametrosQueUsa(ByVal panels As IEnumerable(Of DataPanel)) As IEnumerable(Of Parameter)
        For Each Requerimiento In VariablesQueUsa(panels)
            ' Dashboard parameters are matched first, by EsEquivalente on their keys.
            Dim Parameter = Me.Parameters.FirstOrDefault(Function(p) p.Key.EsEquivalente(Requerimiento))
            If Parameter IsNot Nothing Then
                Yield Parameter
            Else
                'Igual esta en el catálogo, en cuyo caso se copia en los parámetros del informe
                Dim CatalogParameter = Me.Catalogo.Parameters.FirstOrDefault(Function(p) p.Key.EsEquivalente(Requerimiento))
                If CatalogParameter IsNot Nothing Then
                    Me.Parameters = Me.Parameters.Concat({CatalogParameter})
                    Yield CatalogParameter
                End If
            End If
        Next
    End Function

    Public Property Parameters As IEnumerable(Of Parameter) = New Parameter() {} Implements IDashboard.Parameters

    Public Property UserBusinessItems As IEnumerable(Of UserBusinessItem) Implements IDashboard.UserBusinessItems
        Set(ByVal value As IEnumerable(Of UserBusinessItem))
            ' The items get a back-reference to this dashboard, and the final catalog is rebuilt
            ' with this dashboard.
            UserBusinessItemsContainer.Items = value.ToList
            UserBusinessItemsContainer.Items.EmptyIfNull.ForEach(Sub(ByVal item)
                                                                     CType(item, UserBusinessItem).Dashboard = Me
                                                                 End Sub)
            OnUserBusinessItemsChanges()
        End Set
        Get
            Return UserBusinessItemsContainer.Items
        End Get
    End Property

    Public Sub OnUserBusinessItemsChanges()
        If _FinalCatalog IsNot Nothing Then RefreshFinalCatalog()
    End Sub

    Private Function NotNullUserBusinessItems() As IEnumerable(Of UserBusinessItem)
        ' Treats both Nothing and an empty list as an empty sequence.
        Return If(UserBusinessItems.IsNullOrEmpty, {}, UserBusinessItems)
    End Function

    Public Sub AddUserBusinessItem(ByVal o As UserBusinessItem) Implements IDashboard.AddUserBusinessItem
        UserBusinessItems = NotNullUserBusinessItems.Concat({o})
    End Sub

    Public Sub InsertUserBusinessItem(ByVal o As UserBusinessItem, ByVal posicion As UserBusinessItem) Implements IDashboard.InsertUserBusinessItem
        Dim Copy = NotNullUserBusinessItems.ToList
        ' Inserts right after posicion; if posicion is not found IndexOf gives -1, so o goes to
        ' index 0.
        Copy.Insert(Copy.IndexOf(posicion) + 1, o)
        UserBusinessItems = Copy
    End Sub

    Public Function AllUserBusinessItems() As List(Of UserBusinessItem) Implements IDashboard.AllUserBusinessItems
        ' Flattens the top-level items and all nested ones through each item's Items.
        Return NotNullUserBusinessItems.AllRecursive(Of UserBusinessItem)(Function(bi As ICommonBusinessItem) bi.Items).ToList
    End Function

    Public Sub RemoveIfExistsUserBusinessItem(ByVal userBusinessItem As UserBusinessItem) Implements IDashboard.RemoveIfExistsUserBusinessItem
        If AllUserBusinessItems.Contains(userBusinessItem) Then
            ' Top-level items are removed by reassigning the list, which refreshes the catalog;
            ' nested ones are removed from the first parent that holds them, matched by reference.
            If UserBusinessItems.Contains(userBusinessItem) Then
                UserBusinessItems = UserBusinessItems.Except({userBusinessItem})
            Else
                For Each ubi In AllUserBusinessItems
                    If ubi.Items?.Contains(userBusinessItem) Then
                        ubi.Items = ubi.Items.Where(Function(i) i IsNot userBusinessItem).ToList
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    Private Property UserBusinessItemsContainer As UserBusinessItem


    Private NumReports As Integer = 0


#Region "Guardar"

    Public Sub OnBeforeSave() Implements ISaveable.OnBeforeSave
    End Sub

    Public Sub OnAfterSave() Implements ISaveable.OnAfterSave
    End Sub

    Public Function CanSave() As Boolean Implements ISaveable.CanSave
        ' Saving is possible with either a file location or a save URL.
        Return SaveLocation IsNot Nothing OrElse ReportDefinition?.SaveUrl IsNot Nothing
    End Function

    Public Sub CustomSave() Implements ICustomSaveable.CustomSave
        Dim Texto As String = FileContent()
        Dim Url As Uri = ReportDefinition?.SaveUrl
        ' A file location takes precedence over the URL; the text is encrypted with a YAML header
        ' only when a password is set.
        If SaveLocation IsNot Nothing Then
            If EncryptionPassword.IsNotNullOrEmpty Then Texto = Texto.EncryptWithYamlHeader(EncryptionPassword)
            SaveLocation.WriteText(Texto, Nothing)
            Return
        End If
        If Url IsNot Nothing Then
            Dim Definicion As ReportDefinition = ReportDefinition
            ' The URL receives the serialized content with the report name and the parent's full
            ' path; with neither target nothing is saved.
            Dim Peticion As New SaveAnalysisReport With {
                .Report = Texto,
                .Name = Definicion.Name,
                .Path = Definicion.Parent?.FullPath
            }
            Url.Post(Peticion.SydadexSerialize)
            Return
        End If
    End Sub

    Public Sub RenewGuid()
        Guid = Sql.Maths.CreateGuid(8)
    End Sub

    Public Sub OnBeforeSaveAs() Implements ISaveableAs.OnBeforeSaveAs
        ' A save-as gets a new Guid so the copy does not share identity with the original.
        RenewGuid()
    End Sub

#End Region


#Region "Documentación"

    Public Function IsDocumented() As Boolean Implements IDocumentableTreeItem.IsDocumented
        ' Documented when its own text is non-empty, otherwise when any report is documented.
        If Not Documentation.IsNotNullOrEmpty Then
            Return Me.AllReportsBase.Any(Function(rep) rep.IsDocumented())
        End If
        Return True
    End Function

    Public Function ReadDocumentation() As String Implements IDocumentableTreeItem.ReadDocumentation
        Return Documentation
    End Function

    Public Sub WriteDocumentation(ByVal text As String) Implements IDocumentableTreeItem.WriteDocumentation
        Documentation = text
    End Sub

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        Return Nothing
    End Function

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        Return Reports
    End Function

#End Region

End Class
