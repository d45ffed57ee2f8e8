' A WPF properties panel that edits an ApiService's settings in working state held on the panel
' and writes them back to the service only when GuardarCambios succeeds. The constructor loads
' that state: catalogs, search parameters and the authentication config go through SydadexClone,
' headers are parsed into a dictionary and the authorization query is serialized to text. Several
' read-only properties look up the users table, cacheable endpoints and their summary text lazily
' and keep the result. GuardarCambios first checks the static-API rules, then copies each edited
' value onto the service. ShowDialog is the only way to build the panel, since the constructor is
' private.
Imports System.Collections.ObjectModel
Imports System.Net.Http
Imports System.Text
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Partial Public Class PanelApiServiceProperties
    Inherits PanelBase

    ''' <summary>
    ''' Only ShowDialog calls this. The shown code assigns nothing to the service here, but it does
    ''' set Items on the catalog directories it collects into CatalogDefinitions.
    ''' </summary>
    Private Sub New(apiService As ApiService, p As Proyecto, startView As PanelApiServicePropertiesViews, fileLocation As FileLocation)
        MyBase.New(ValmeZo.Language.Literals.Properties)
        InitializeComponent()

        Me._File = fileLocation
        Me._StartView = startView

        Me.Service = apiService
        ' EmptyIfNull means a service with no assistants still yields an empty, editable
        ' collection.
        Me._Assistants = New ObservableCollection(Of IChatAssistant)(Me.Service.Assistants.EmptyIfNull)

        If p IsNot Nothing Then
            p.ActualLocation()
        End If

        Me._CatalogDefinitions = New List(Of IApiCatalogDefinitionBase)(Me.Service.Catalogs.EmptyIfNull.SydadexClone)
        ' The child selector returns Nothing for anything that is not a directory, so the walk
        ' only descends into directories. Each directory found then gets its Items replaced by a
        ' List, so Items is never null after construction.
        For Each directory As IApiCatalogDirectory In Me.CatalogDefinitions.AllRecursive(Function(item As IApiCatalogDefinitionBase) As IEnumerable(Of IApiCatalogDefinitionBase)
                                                                                             If TypeOf item IsNot IApiCatalogDirectory Then
                                                                                                 Return Nothing
                                                                                             End If
                                                                                             Return item.Cast(Of IApiCatalogDirectory).Items
                                                                                         End Function).OfType(Of IApiCatalogDirectory)
            directory.Items = directory.Items.EmptyIfNull.ToList
        Next

        Me._Project = p

        ' The null-conditional leaves the text Nothing when the service has no authorization
        ' query, and GuardarCambios treats that as "clear the query".
        Me.AuthorizationQueryString = apiService.AuthorizationQuery?.SydadexSerialize
        ' UseAuthorization is switched on only when the service already has a config. Otherwise
        ' OauthAuthorization stays the new OauthConfiguration from its initializer, and it reaches
        ' the service only if the user enables authorization.
        If Me.Service.AuthenticationConfiguration IsNot Nothing Then
            Me._OauthAuthorization = Me.Service.AuthenticationConfiguration.SydadexClone
            Me.UseAuthorization = True
        End If
        Me.HttpHeaders = apiService.HttpHeader?.CssYamlToStringDictionary
        ' Falling back to an empty dictionary guarantees that GuardarCambios can read
        ' HttpHeaders.Count without a null check.
        If Me.HttpHeaders Is Nothing Then
            Me.HttpHeaders = New Dictionary(Of String, String)()
        End If
        Me.ApiSearchParameters.AddRange(apiService.SearchParameters.EmptyIfNull.SydadexClone)

        Me.StartSize = New Size(615, Me.MinHeight)
        Me.EstablecerViewModel(apiService, False)
        Me.AcceptIconVisible = False
        Me.IsHeightSizable = False
    End Sub

    ''' <summary>
    ''' The start view is applied only when it differs from the current view, which defaults to
    ''' General. Setting SelectedView can trigger the users-table check and the users load. The
    ''' notify call then refreshes bindings that depend on those values.
    ''' </summary>
    Private Sub PanelBase_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If Me._StartView <> Me.SelectedView Then
            Me.SelectedView = Me._StartView
            CType(Me.ViewModelClon, ViewModelClon(Of Object)).NotifySomePropertiesMightHaveChanged()
        End If
    End Sub

    Private _SelectedView As PanelApiServicePropertiesViews = PanelApiServicePropertiesViews.General
    Public Property SelectedView As PanelApiServicePropertiesViews
        Get
            Return Me._SelectedView
        End Get
        Set(Value As PanelApiServicePropertiesViews)
            ' The value is stored before the checks run. If the Users view is chosen without a
            ' users table, the view stays selected, the message box appears and no users are
            ' loaded.
            Me._SelectedView = Value

            If Value = PanelApiServicePropertiesViews.Users Then

                If Not Me.HasUsersTableConfigured Then
                    UserInteraction.Box(ValmeZo.Language.Literals.TheUsersTableIsNotDefined)
                    Return
                End If

                ' Users are queried only once. Later switches back to the Users view reuse the
                ' loaded table.
                If Me.Users Is Nothing Then
                    Me.Users = ValmeZo.ExtensionesDeString.ExecuteQuery(SydadexViewName.Users.SelectAllSql(Nothing),
                                                                             Me.Project.ExecutionHandler.CreateEngineContext)
                End If
            End If
        End Set
    End Property

    <ModelProperty>
    Public Property Title As String
    <ModelProperty>
    Public Property Description As String
    <ModelProperty>
    Public Property Version As String = "0.0.1"
    <ModelProperty>
    Public Property Summary As String
    <ModelProperty>
    Public Property Cacheable As Boolean
    <ModelProperty>
    Public Property FileStoreCache As String
    <ModelProperty>
    Public Property IsStaticApi As Boolean
    Public Property UseAuthorization As Boolean
    Public ReadOnly Property ApiSearchParameters As New ObservableCollection(Of ApiSearchParameter)
    ''' <summary>
    ''' Replaced through its backing field in the constructor when the service has a config. The
    ''' ClientId, IssuerUrl and InsertNewUsers properties below read and write this object directly.
    ''' </summary>
    Public ReadOnly Property OauthAuthorization As New OauthConfiguration
    Public Property OauthAuthorizationClientId As String
        Get
            Return Me.OauthAuthorization.ClientId
        End Get
        Set(Value As String)
            Me.OauthAuthorization.ClientId = Value
        End Set
    End Property
    Public Property OauthAuthorizationIssuerUrl As Uri
        Get
            Return Me.OauthAuthorization.IssuerUrl
        End Get
        Set(Value As Uri)
            Me.OauthAuthorization.IssuerUrl = Value
        End Set
    End Property
    Public Property InsertNewUsers As Boolean
        Get
            Return Me.OauthAuthorization.InsertNewUsers
        End Get
        Set(Value As Boolean)
            Me.OauthAuthorization.InsertNewUsers = Value
            ' This is only a warning: InsertNewUsers stays set even when no users table exists.
            If Value AndAlso Not Me.HasUsersTableConfigured Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheUsersTableIsNotDefined)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing means "not looked up yet". When there is no current data source, or the lookup
    ''' throws (CoreModule.Try falls back to Nothing), the lookup is retried on the next read. An
    ''' empty name is kept and counts as not configured.
    ''' </summary>
    Private UsersTableName As String
    Public ReadOnly Property HasUsersTableConfigured As Boolean
        Get
            If UsersTableName Is Nothing Then
                Dim datasource = Me.Project.ExecutionHandler.CurrentDataSource
                If datasource IsNot Nothing Then
                    UsersTableName = CoreModule.Try(Function() datasource.GetUsersTableName, Nothing)
                End If
            End If

            Return Not UsersTableName.IsNullOrEmpty
        End Get
    End Property
    Private _CachingEndpointsString As String
    Public ReadOnly Property CachingEndpointsString As String
        Get
            ' Built only while Cacheable is true and then kept, so later changes to Cacheable or
            ' to the endpoints do not refresh it. For example, with 3 cacheable endpoints, 3 is
            ' formatted into ParameterCacheablePaths.
            If _CachingEndpointsString Is Nothing AndAlso Me.Cacheable Then
                Dim count As Integer = Me.CacheableEndpoints.Count
                Me._CachingEndpointsString = String.Format(ValmeZo.Language.Literals.ParameterCacheablePaths, count)
            End If
            Return _CachingEndpointsString
        End Get
    End Property
    Private _CacheableEndpoints As IEnumerable(Of String)
    Public ReadOnly Property CacheableEndpoints As IEnumerable(Of String)
        Get
            If _CacheableEndpoints Is Nothing AndAlso Me.Cacheable Then
                ' ToList evaluates the endpoints once, so counting them and listing them in
                ' ViewCachingEndpoints do not recompute them. While Cacheable is false, this
                ' returns Nothing.
                Me._CacheableEndpoints = Me.Service.CacheableEndpoints(Me.Project.CreateEngineContext()).ToList
            End If
            Return Me._CacheableEndpoints
        End Get
    End Property
    Public ReadOnly Property ShowUseSydadexAuthentication As Boolean
        Get
            ' The option is offered only when authorization is on and both the client id and the
            ' issuer URL are still empty.
            Return Me.UseAuthorization AndAlso Me.OauthAuthorizationClientId.IsNullOrEmpty AndAlso Me.OauthAuthorizationIssuerUrl Is Nothing
        End Get
    End Property
    Public ReadOnly Property AvailableFileStores As IEnumerable(Of String)
        Get
            ' The leading Nothing entry gives the list an empty choice, so the file store cache
            ' can be unset.
            Return Me.Project.AvailableFileStoresNames.Prepend(Nothing)
        End Get
    End Property
    Public Property AuthorizationQueryString As String
    Public Property Users As DataTable
    Public Property HttpHeaders As Dictionary(Of String, String)
    Public ReadOnly Property Assistants As ObservableCollection(Of IChatAssistant)
    Public ReadOnly Property CatalogDefinitions As New List(Of IApiCatalogDefinitionBase)
    Public ReadOnly Property Project As Proyecto
    Public ReadOnly Property File As FileLocation
    Private ReadOnly Service As ApiService
    Private ReadOnly _StartView As PanelApiServicePropertiesViews

    ''' <summary>
    ''' The open command can run only while a file store name is selected.
    ''' </summary>
    Public ReadOnly Property OpenCacheLocationCommand As New Comando(AddressOf Me.OpenCacheLocation, AddressOf Me.HasFileStoreConfigured)
    Public ReadOnly Property EditAuthorizationQueryCommand As New Comando(AddressOf Me.EditAuthorizationQuery)
    Public ReadOnly Property ViewIssuerResponseCommand As New Comando(AddressOf Me.ViewIssuerResponse)
    Public ReadOnly Property ViewCachingEndpointsCommand As New Comando(AddressOf Me.ViewCachingEndpoints)
    Public ReadOnly Property UseSydadexAuthenticationCommand As New Comando(AddressOf Me.UseSydadexAuthentication)

    ''' <summary>
    ''' The directory is resolved by name on every call. When nothing resolves, the command does
    ''' nothing.
    ''' </summary>
    Private Sub OpenCacheLocation()
        Dim location As IDirectoryLocation = Me.FileStoreLocation
        If location Is Nothing Then
            Return
        End If
        location.Localizator.ProcessStart()
    End Sub
    Private Function HasFileStoreConfigured() As Boolean
        Return Not Me.FileStoreCache.IsNullOrEmpty
    End Function
    Private Sub ViewIssuerResponse()
        ' When the issuer's configuration cannot be read, the text panel opens with Nothing as its
        ' content.
        Dim response As OpenIdConfiguration = OpenIdConfiguration.Read(Me.OauthAuthorization.IssuerUrl)
        Dim content As String = If(response IsNot Nothing, response.JsonSerialize, Nothing)
        Dim options As New PanelTextOptions() With {
            .IsReadOnly = True,
            .Size = New Size(735, 376)
        }

        PanelTexto.Show(content, options)
    End Sub
    Private Sub EditAuthorizationQuery()
        Dim result As PanelResult(Of String) =
            PanelEditorRenreVo.Show(New PanelEditorRenreVoOptions() With {
                                         .RenreVo = Me.AuthorizationQueryString,
                                         .ValidateCodeType = RenreVoValidationType.GetStatements},
                                     Me.Project.CreateEngineContext)
        ' A cancelled editor leaves the existing query text untouched.
        If result.IsAccepted Then
            Me.AuthorizationQueryString = result.Value
        End If
    End Sub
    Private Function FileStoreLocation() As IDirectoryLocation
        Return Me.Project.CreateEngineContext().GetFileStoreDirectoryByName(Me.FileStoreCache)
    End Function
    Private Sub ViewCachingEndpoints()
        Dim table As New DataTable()
        table.Columns.Add(ValmeZo.Language.Literals.Path, GetType(String))
        ' The second header reuses the FilePathColon literal with its trailing colon trimmed.
        table.Columns.Add(ValmeZo.Language.Literals.FilePathColon.TrimEnd(":"c), GetType(String))

        Dim location As IDirectoryLocation = Me.FileStoreLocation
        For Each item As String In Me.CacheableEndpoints
            ' When no file store resolves, each endpoint still gets a row, with Nothing in the
            ' path column.
            Dim path As FileLocation = If(location?.GetJsonCacheLocation(item), Nothing)

            table.Rows.Add(item, path?.NotCustomUri().ToString)
        Next

        PanelDataTable.Show(table, False)
    End Sub
    ''' <summary>
    ''' After this runs, the client id is a fixed non-empty literal, so ShowUseSydadexAuthentication
    ''' becomes false.
    ''' </summary>
    Private Sub UseSydadexAuthentication()
        Me.OauthAuthorizationIssuerUrl = NorterenUserPool.IssuerUrl
        Me.OauthAuthorizationClientId = "YOUR_CLIENT_ID"
    End Sub

    ''' <summary>
    ''' Both static-API checks run before anything is written to the service, so a save rejected
    ''' there leaves the service untouched.
    ''' </summary>
    Public Overrides Function GuardarCambios() As Boolean
        If Me.IsStaticApi Then
            ' A static API needs every endpoint to use GET. A single POST endpoint blocks the
            ' save.
            Dim endpointsNotGet = Me.Service.Endpoints.Where(Function(item) item.Method <> HttpMethod.Get)
            If endpointsNotGet.Any Then
                ValmeZo.UserInteraction.Box(ValmeZo.Language.Literals.TheServiceCannotBeMarkedAsAStaticApiBecauseSomeEndpointsAreNotGet)
                Return False
            End If
        End If

        ' An endpoint counts as incompatible if any of the four values is non-null, with empty
        ' Statements treated as null. For example, an endpoint with only PayloadSchema set gives
        ' one non-null item, so it is listed.
        Dim endpointsWithPropertyIncompatibles = Me.Service.Endpoints.Where(Function(item) Not (New Object() {item.FoundQuery, item.AuthorizationQuery, item.PayloadSchema, item.Statements.NullIfEmpty}).SkipNulls.IsNullOrEmpty).ToList
        If Me.IsStaticApi AndAlso Not endpointsWithPropertyIncompatibles.IsNullOrEmpty Then
            Dim msg As New StringBuilder()
            msg.AppendLine(ValmeZo.Language.Literals.TheServiceCannotBeMarkedAsStaticApiBecauseSomeEndpointUsesAnIncompatiblePropertyParentheses404Verification401VerificationPayloadSchemaActions)
            msg.AppendLine()
            msg.AppendLine("Endpoints:")
            endpointsWithPropertyIncompatibles.ForEach(Sub(item) msg.AppendLine(item.Path))
            ValmeZo.UserInteraction.Box(msg.ToString)
            Return False
        End If

        If Me.UseAuthorization Then
            ' The panel's own OauthAuthorization instance is assigned, not a fresh clone.
            Me.Service.AuthenticationConfiguration = Me.OauthAuthorization
        Else
            Me.Service.AuthenticationConfiguration = Nothing
        End If

        If Me.AuthorizationQueryString.IsNullOrEmpty Then
            Me.Service.AuthorizationQuery = Nothing
        Else
            ' A parse failure returns False, but by then AuthenticationConfiguration has already
            ' been assigned on the service.
            Try
                If Not Me.AuthorizationQueryString.IsNullOrEmpty Then
                    Me.Service.AuthorizationQuery = Me.AuthorizationQueryString.ToQueryStatement()
                End If
            Catch ex As Exception
                UserInteraction.Box(String.Format(ValmeZo.Language.Literals.ErrorGettingParameter, ValmeZo.Language.Literals.Verification403Forbidden.EntrecomillaDoble), ex)
                Return False
            End Try
        End If

        ' An empty header dictionary is stored as Nothing rather than an empty string.
        If Me.HttpHeaders.Count = 0 Then
            Me.Service.HttpHeader = Nothing
        Else
            Me.Service.HttpHeader = Me.HttpHeaders.ConcatCssYamlToValues()
        End If

        ' NullIfEmpty turns empty assistant and catalog lists into Nothing on the service.
        Me.Service.Assistants = Me.Assistants.ToList.NullIfEmpty
        Me.Service.Catalogs = Me.CatalogDefinitions.NullIfEmpty

        Return MyBase.GuardarCambios
    End Function

    Public Shared Function ShowDialog(apiService As ApiService, p As Proyecto, view As PanelApiServicePropertiesViews, file As FileLocation) As Boolean
        ' Builds the panel and returns whatever VentanaBase.MostrarVentana reports for the window.
        Return VentanaBase.MostrarVentana(New PanelApiServiceProperties(apiService, p, view, file))
    End Function
End Class
End Namespace
