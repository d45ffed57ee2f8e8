' Main-window view model for configuring a server: it exposes the shared Config.Server and
' Config.Machine settings as bindable properties, and every setter writes straight through to
' those settings. Commands run the larger workflows: checking a server's status, picking and
' installing a release into InstallDirectory, editing Google authentication keys, preparing the
' log database, and saving. Verification results (VerificationAddress, VerifiedServer,
' ConnectionErrorMessage, VerificationSucceeded) are held only here, and changing the address
' clears them. Save must run for Bindings edits to reach Config.Server, because the collection is
' a separate list built in the constructor.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles
Imports Sydadex.Sql

Namespace View

    Public Class MainWindowViewModel
        Inherits Model.NotifyPropertyChanged

#Region "Propiedades Bindeables"

        Private _SelectedView As MainWindowViews
        Public Property SelectedView As MainWindowViews
            Get
                Return _SelectedView
            End Get
            Set(value As MainWindowViews)
                _SelectedView = value
                RaisePropertyChanged("SelectedView")
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes Config.Server directly, so there is no local copy to keep in sync.
        ''' Before the window is loaded, assigning a database leaves IsLogEnabled untouched;
        ''' afterwards, choosing one also switches logging on.
        ''' </summary>
        Public Property LogDataBase As IDataSource
            Get
                Return Config.Server.LogDataBase
            End Get
            Set(value As IDataSource)
                Config.Server.LogDataBase = value
                If MainWindow.IsLoaded Then
                    IsLogEnabled = True
                End If
                RaisePropertyChanged("LogDataBase")
            End Set
        End Property

        Public Property IsLogEnabled As Boolean
            Get
                Return Config.Server.IsLogEnabled
            End Get
            Set(value As Boolean)
                Config.Server.IsLogEnabled = value
                RaisePropertyChanged("IsLogEnabled")
            End Set
        End Property

        Public Property ServerName() As String
            Get
                Return Config.Server.ServerName
            End Get
            Set(ByVal value As String)
                Config.Server.ServerName = value
                RaisePropertyChanged("ServerName")
            End Set
        End Property

        ''' <summary>
        ''' Raises ServerAddressString as well, because that property's getter is derived from this
        ''' Uri.
        ''' </summary>
        Public Property ServerAddress As Uri
            Get
                Return Config.Server.ServerAddress
            End Get
            Set(value As Uri)
                Config.Server.ServerAddress = value
                RaisePropertyChanged("ServerAddress")
                RaisePropertyChanged("ServerAddressString")
            End Set
        End Property

        Private _ServerAddressString As String
        ''' <summary>
        ''' The getter prefers the parsed Uri. When the typed text yields no Uri, ServerAddress is
        ''' Nothing and the raw text held in _ServerAddressString is returned, so the field keeps
        ''' showing what was typed.
        ''' </summary>
        Public Property ServerAddressString As String
            Get
                If ServerAddress IsNot Nothing Then
                    Return ServerAddress.ToString
                End If
                Return _ServerAddressString
            End Get
            Set(value As String)
                _ServerAddressString = value
                ' Results from a previous check belonged to the old address, so they are cleared
                ' before the new address is applied.
                VerifiedServer = Nothing
                VerificationAddress = Nothing
                ConnectionErrorMessage = Nothing
                ServerAddress = value.TryToAbsoluteUri
                RaisePropertyChanged("ServerAddressString")
            End Set
        End Property

        Public Property ConfigurationDirectory As IO.DirectoryInfo
            Get
                Return Config.Machine.ConfigurationDirectory
            End Get
            Set(value As IO.DirectoryInfo)
                Config.Machine.ConfigurationDirectory = value
                RaisePropertyChanged("ConfigurationDirectory")
            End Set
        End Property

        Public Property GoogleAuthKeys As GoogleAuthKeys
            Get
                Return Config.Server.GoogleAuthKeys
            End Get
            Set(value As GoogleAuthKeys)
                Config.Server.GoogleAuthKeys = value
                RaisePropertyChanged("GoogleAuthKeys")
            End Set
        End Property

        Public Property InstallDirectory As IO.DirectoryInfo
            Get
                Return Config.Server.InstallDirectory
            End Get
            Set(value As IO.DirectoryInfo)
                Config.Server.InstallDirectory = value

                ' Once the window is loaded, choosing an empty directory immediately offers to
                ' install the latest release into it. Assignments made before loading, and
                ' non-empty directories, only update the setting.
                If MainWindow.IsLoaded AndAlso value IsNot Nothing AndAlso value.IsEmptyDirectory Then
                    InstallSydadexServer(UpdatesWeb.GetLastReleaseItem(SydadexProducts.SydadexServer))
                End If

                RaisePropertyChanged("InstallDirectory")
                ' InstalledVersion is read from Config.Server, which may depend on the directory,
                ' so bindings are told to re-read it.
                RaisePropertyChanged("InstalledVersion")
                ' The version-selection command is enabled only while InstallDirectory is not
                ' Nothing, so its state is re-evaluated here.
                SelectSydadexServerVersionCommand.RaiseCanExecuteChanged()
            End Set
        End Property

        Public Property UseHttpsRedirection As Boolean
            Get
                Return Config.Server.UseHttpsRedirection
            End Get
            Set(value As Boolean)
                Config.Server.UseHttpsRedirection = value
                RaisePropertyChanged("UseHttpsRedirection")
            End Set
        End Property

        ''' <summary>
        ''' Pass-through with no setter. Code that changes what is installed must raise
        ''' InstalledVersion itself, as the install routine does.
        ''' </summary>
        Public ReadOnly Property InstalledVersion As String
            Get
                Return Config.Server.InstalledVersion
            End Get
        End Property

        Public ReadOnly Property UpdateFile As IO.FileInfo
            Get
                Return Config.Server.UpdateFile
            End Get
        End Property

        Private _VerificationSucceeded As Boolean
        Public Property VerificationSucceeded As Boolean
            Get
                Return _VerificationSucceeded
            End Get
            Set(value As Boolean)
                _VerificationSucceeded = value
                RaisePropertyChanged("VerificationSucceeded")
            End Set
        End Property

        Private _ConnectionErrorMessage As String
        Public Property ConnectionErrorMessage As String
            Get
                Return _ConnectionErrorMessage
            End Get
            Set(value As String)
                _ConnectionErrorMessage = value
                RaisePropertyChanged("ConnectionErrorMessage")
            End Set
        End Property

        Private _VerificationAddress As Uri
        Public Property VerificationAddress As Uri
            Get
                Return _VerificationAddress
            End Get
            Set(value As Uri)
                _VerificationAddress = value
                RaisePropertyChanged("VerificationAddress")
            End Set
        End Property

        Private _VerifiedServer As ServerConfig
        Public Property VerifiedServer As ServerConfig
            Get
                Return _VerifiedServer
            End Get
            Set(value As ServerConfig)
                _VerifiedServer = value
                RaisePropertyChanged("VerifiedServer")
            End Set
        End Property

#End Region
        Public Property Bindings As ObservableCollection(Of BindingConfiguration)

        Private ReadOnly MainWindow As MainWindow
        ' Constructor
        Public Sub New(mw As MainWindow)
            Me.MainWindow = mw
            ' The collection is built from the configured bindings and is what the UI edits.
            ' Config.Server.Bindings only receives it again in Save.
            Bindings = New ObservableCollection(Of BindingConfiguration)(Config.Server.Bindings.EmptyIfNull())

            ' Machine configuration is switched on before ConfigurationDirectory is assigned, and
            ' that assignment goes through the setter into Config.Machine.
            Config.Machine.UseMachineConfiguration = True
            ConfigurationDirectory = SydadexDirectories.ConfigurationDirectory
        End Sub
#Region "Propiedades de Comandos"
        Public Property CheckServerStatusCommand As New Comando(Sub() CheckServerStatus())

        ''' <summary>
        ''' The second lambda is the can-execute check, so the command stays disabled until an
        ''' install directory exists.
        ''' </summary>
        Public ReadOnly Property SelectSydadexServerVersionCommand As Comando = New Comando(Sub() SelectSydadexServerVersion(), Function() InstallDirectory IsNot Nothing)

        ''' <summary>
        ''' The command parameter must be a Uri; the lambda passes it to Start.
        ''' </summary>
        Public Property OpenUrlCommand As New Comando(Sub(url As Uri) url.Start)

        Public Property CreateOrUpdateLogDatabaseCommand As New Comando(Sub() CreateOrUpdateLogDatabase(LogDataBase))

        Public ReadOnly Property EditGoogleAuthPropertiesCommand As New Comando(Sub() EditGoogleAuthProperties())

        Private Sub EditGoogleAuthProperties()
            ' Uses the existing keys, or a new empty object when none are set. It then edits a
            ' clone, so cancelling the panel leaves the configured keys unchanged.
            Dim props As Common.GoogleAuthKeys = {GoogleAuthKeys, New Common.GoogleAuthKeys}.FirstNotNull.SydadexClone
            If PanelGoogleAuthKeys.Show(props) Then
                GoogleAuthKeys = props
            End If
        End Sub

        Public Property SaveCommand As New Comando(Sub() Save())
#End Region


        ''' <summary>
        ''' Clears all earlier results first. With a valid address it requests "config" under the
        ''' server address and deserializes a ServerConfig; any exception keeps VerifiedServer as
        ''' Nothing and shows its message. VerificationSucceeded is updated only when the address
        ''' check passes, otherwise it keeps its previous value.
        ''' </summary>
        Private Sub CheckServerStatus()
            VerificationAddress = Nothing
            VerifiedServer = Nothing
            ConnectionErrorMessage = Nothing
            If CheckServerAddress() Then
                VerificationAddress = ServerAddress.CombineUrl("config")
                Try
                    VerifiedServer = VerificationAddress.SydadexDeserialize(Of ServerConfig)
                Catch ex As Exception
                    VerifiedServer = Nothing
                    ConnectionErrorMessage = ex.Message
                End Try
                VerificationSucceeded = VerifiedServer IsNot Nothing
            End If
        End Sub

        Private Sub SelectSydadexServerVersion()
            Dim versiones = UpdatesWeb.SydadexServerHistory
            ' The item template that renders each release in the picker is loaded from a pack URI
            ' resource dictionary and looked up by the ReleaseItem type key.
            Dim rd As New ResourceDictionary With {.Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/UpdateReleaseItemTemplate.xaml", UriKind.Absolute)}
            Dim template = rd(GetType(ReleaseItem))
            Dim selected = PanelSeleccionObjeto.SelectSingleResultOrDefaultSelected(New PanelSeleccionObjetoOptions(Of ReleaseItem)(versiones) With {.Title = ValmeZo.Language.Literals.SelectTheVersionToInstall, .ShowFilter = False, .StartSize = New Size(400, 250), .ItemTemplate = template})
            ' A Nothing selection is ignored by InstallSydadexServer.
            InstallSydadexServer(selected)
        End Sub

        ''' <summary>
        ''' Does nothing for Nothing. After the user confirms, it deletes any existing update file,
        ''' then downloads and unzips the release into InstallDirectory inside a wait window.
        ''' Afterwards the update file must exist, so its presence shows that this package supplied
        ''' it.
        ''' </summary>
        Private Sub InstallSydadexServer(release As ReleaseItem)
            If release IsNot Nothing Then
                Try
                    If UserInteraction.Question({String.Format(ValmeZo.Language.Literals.AskEnsureWantUpdateSydadexServerToVersionParameter, release.Version), ValmeZo.Language.Literals.EnsureTheIisServerIsStoppedAtThisTime}) Then
                        UpdateFile?.DeleteIfExists()
                        ' ThrowExecutionExceptions lets download or unzip failures reach the Catch
                        ' below instead of being absorbed by the wait window.
                        If VentanaEspera.MostrarDialogo(New WaitWindowOptions With {.Header = ValmeZo.Language.Literals.InstallingSydadexServer, .Action = Sub() release.Download.UnzipNugetTo(InstallDirectory), .ThrowExecutionExceptions = True}) Then
                            If Not UpdateFile.IsNotNullAndExists Then
                                ' Throwing here sends a package without the update file through
                                ' the same cleanup path as a failed download.
                                Throw New SydadexException(String.Format(ValmeZo.Language.Literals.FileNotFoundParameter, UpdateFile))
                            End If
                            RaisePropertyChanged("InstalledVersion")
                            UserInteraction.Box(String.Format(ValmeZo.Language.Literals.SydadexServerParameterHasBeenInstalledSuccessfully, release.SystemVersion))
                        End If
                    End If
                Catch ex As Exception
                    ' A partial install must not leave an update file behind, and InstalledVersion
                    ' is refreshed because the directory contents may have changed before the
                    ' failure.
                    UpdateFile?.DeleteIfExists()
                    RaisePropertyChanged("InstalledVersion")
                    UserInteraction.Box(ValmeZo.Language.Literals.ErrorInstallingSydadexServer, ex)
                End Try
            End If
        End Sub

        Private Function CheckServerAddress() As Boolean
            If ServerAddress Is Nothing Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheSpecifiedServerUrlIsNotValid)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Shared and Friend, so it can be called without a view model instance. A connection error
        ''' is reported and stops everything else. An outdated data model shows its status and then
        ''' runs the deployment action in the execution panel. An up-to-date model only shows its
        ''' status.
        ''' </summary>
        Friend Shared Sub CreateOrUpdateLogDatabase(logDataSource As IDataSource)
            Dim logDb = New LogDatabase(logDataSource)
            Dim connectionError = logDataSource.ConnectionError
            If Not connectionError.IsNullOrEmpty Then
                UserInteraction.Box(connectionError)
            Else
                If Not logDb.IsDataModelUpdated Then
                    UserInteraction.Box({logDb.Status, ValmeZo.Language.Literals.TheDatabaseWillThenBeUpdated}.JoinSpacedLines)
                    Dim context = New EngineContext With {.Connection = logDataSource}
                    PanelEjecucion.ShowDialog(New DeployDatabaseAction(logDb), context, False)
                Else
                    UserInteraction.Box(logDb.Status)
                End If
            End If
        End Sub

        Private Sub Save()
            ' Bindings are copied back first so the server save includes edits made in the list.
            ' The machine settings are saved before the server settings.
            Config.Server.Bindings = Bindings
            Config.Machine.Save()
            Config.Server.Save()
        End Sub

    End Class
End Namespace
