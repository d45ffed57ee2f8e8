' Presents the general options dialog. Configuration values are bound through the view model from
' Config.Common, while cloned servers, credentials, connections and named directories are edited
' in sub-dialogs and written back only on save. Extra option pages come from module loaders
' registered statically before the panel is built. On save, modules are validated first, then the
' base save and the module saves run, the collections are stored and the configuration is saved,
' and a language change refreshes localized values.
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Sql
Imports System.Collections.ObjectModel
Imports System.IO

Namespace Paneles
''' <summary>
''' Opciones generales del sistema
''' </summary>
Partial Public Class PanelGlobalOptions : Inherits PanelBase : Implements IPanelWithCustomModules

#Region "Register Modules"

    ''' <summary>
    ''' Shared by all instances. Because this is a HashSet, registering the same loader twice keeps
    ''' one entry. The constructor reads the set, so a loader registered later is not used by panels
    ''' that already exist.
    ''' </summary>
    Private Shared ReadOnly RegisteredModules As New HashSet(Of PanelModuleLoader(Of PanelModuleOptions))

    Public Shared Sub RegisterModule(moduleLoader As PanelModuleLoader(Of PanelModuleOptions))
        RegisteredModules.Add(moduleLoader)
    End Sub

#End Region

    Public Property SelectedView As Object
    Public Property Servers As ObservableCollection(Of DocumentServer)
    Public Property NetworkCredentials As List(Of HostNetworkCredentials)
    Public Property NamedDirectories As StringDictionary(Of String)
    ''' <summary>
    ''' Returns Nothing when there are no entries, so the bound text stays empty. Three entries give
    ''' "3 " plus the plural literal in lower case, and one entry uses the singular literal.
    ''' </summary>
    Public ReadOnly Property NamedDirectoriesText As String
        Get
            If NamedDirectories.IsNullOrEmpty Then Return Nothing
            Dim name As String = ValmeZo.Language.Literals.NamedDirectories
            If NamedDirectories.Count = 1 Then name = ValmeZo.Language.Literals.NamedDirectory
            Return $"{NamedDirectories.Count} {name.ToLower}"
        End Get
    End Property
    Public Property ComputerConnections As IEnumerable(Of IDataSource)
    ''' <summary>
    ''' Uses the same count-plus-label scheme as NamedDirectoriesText, applied to
    ''' ComputerConnections.
    ''' </summary>
    Public ReadOnly Property ComputerConnectionsText As String
        Get
            If ComputerConnections.IsNullOrEmpty Then Return Nothing
            Dim name As String = ValmeZo.Language.Literals.ComputerConnections
            If ComputerConnections.Count = 1 Then name = ValmeZo.Language.Literals.ComputerConnection
            Return $"{ComputerConnections.Count} {name.ToLower}"
        End Get
    End Property

    ''' <summary>
    ''' Directorio donde se almacenan las descargas
    ''' </summary>
    <ModelProperty>
    Public Property DownloadsDirectory As DirectoryInfo
    <ModelProperty>
    Public Property LocalCubesFolder As DirectoryInfo

    ''' <summary>
    ''' Lenguaje de los elementos predefinidos de la interface de usuario
    ''' </summary>
    <ModelProperty>
    Public Property InterfaceLanguage As Languages
    ''' <summary>
    ''' Indica si el programa se buscará automáticamente actualizaciones
    ''' </summary>
    <ModelProperty>
    Public Property AutoUpdate As Boolean

    ''' <summary>
    ''' Datos del proxy actual
    ''' </summary>
    <ModelProperty>
    Public Property Proxy As INetworkProxy

    ''' <summary>
    ''' Editor por defecto para ficheros de texto
    ''' </summary>
    <ModelProperty>
    Public Property DefaultTextEditor As FileInfo

    ''' <summary>
    ''' Cuenta de correo
    ''' </summary>
    <ModelProperty>
    Public Property MailAccount As MailConfiguration

    ''' <summary>
    ''' Directorio en el que se guardan las copias de seguridad
    ''' </summary>
    <ModelProperty>
    Public Property BakDirectory As DirectoryInfo
    <ModelProperty>
    Public Property GitHubToken As GitHubToken
    <ModelProperty> Public Property AmazonProfile As IAmazonProfile
    Public ReadOnly Property UseMachineConfiguration As Boolean
        Get
            Return Config.Machine.UseMachineConfiguration
        End Get
    End Property
    Public ReadOnly Property ConfigurationDirectory As DirectoryInfo
        Get
            Return CronoDirectories.ConfigurationDirectory
        End Get
    End Property

    ''' <summary>
    ''' Tells the module infrastructure which property holds the selected page.
    ''' </summary>
    Public ReadOnly Property ModuleSelectPropertyName As String Implements IPanelWithCustomModules.ModuleSelectPropertyName
        Get
            Return NameOf(SelectedView)
        End Get
    End Property

    Public ReadOnly Property RibbonGroup As DevExpress.Xpf.Ribbon.RibbonPageGroup Implements IPanelWithCustomModules.RibbonGroup
        Get
            Return PART_RibbonGroup
        End Get
    End Property

    Public ReadOnly Property PageView As DevExpress.Xpf.WindowsUI.PageView Implements IPanelWithCustomModules.PageView
        Get
            Return PART_PageView
        End Get
    End Property

    Private ReadOnly _InitialLanguage As Languages
    Private _DefaultView As PanelGlobalOptionsViews
    ''' <summary>
    ''' Loaded once in the constructor, then used by GuardarCambios to validate and save each
    ''' module.
    ''' </summary>
    Private ReadOnly Modules As IEnumerable(Of PanelModuleBase)
    Private Sub New(view As PanelGlobalOptionsViews)
        MyBase.New(ValmeZo.Language.Literals.GeneralOptions)
        ' Clones are edited, so changes reach Config.Common only in GuardarCambios and are
        ' discarded if the dialog is cancelled.
        Servers = New ObservableCollection(Of DocumentServer)(EmptyIfNull(Config.Common.Servers).CronoClone)
        NetworkCredentials = EmptyIfNull(Config.Common.NetworkCredentials).CronoClone.ToList
        ComputerConnections = EmptyIfNull(Config.Common.Connections).CronoClone
        Dim savedDirectories = Directories.NamedDirectories
        ' NamedDirectories stays Nothing when none are saved; NamedDirectoriesText and
        ' GuardarCambios treat Nothing and empty alike.
        If Not savedDirectories.IsNullOrEmpty Then NamedDirectories = savedDirectories.CronoClone
        _DefaultView = view
        InitializeComponent()
        ' The modules receive this settings object. Its OverridePanelSize then becomes StartSize,
        ' which is 600 by 576 unless a module changes it.
        Dim initialModuleSettings As New PanelModuleOptions With {.OverridePanelSize = New Size(600, 576)}
        Modules = LoadModules(Of PanelModuleOptions)(Me, RegisteredModules, initialModuleSettings)
        StartSize = initialModuleSettings.OverridePanelSize
        EstablecerViewModel(Config.Common, False)
        ' Captured after the view model is set, so GuardarCambios can tell whether the interface
        ' language was changed.
        _InitialLanguage = InterfaceLanguage
        AcceptIconVisible = False
    End Sub

    Private Sub OnLoaded() Handles Me.Loaded
        ' Selecting the requested page waits until Loaded, after InitializeComponent and module
        ' loading have run. The notification then refreshes the bindings.
        SelectedView = _DefaultView
        NotifySomePropertiesMightHaveChanged(Me)
    End Sub

#Region "Commands"

    Public ReadOnly Property EditNamedDirectoriesCommand As New Comando(AddressOf EditNamedDirectories)
    Private Sub EditNamedDirectories()
        Dim result = PanelNamedDirectoriesManager.Show(NamedDirectories)
        ' Cancelling keeps the current value. An accepted empty result becomes Nothing, so saving
        ' deletes the named directories file.
        If result.IsAccepted Then NamedDirectories = result.Value.NullIfEmpty()
    End Sub

    Public ReadOnly Property EditComputerConnectionsCommand As New Comando(AddressOf EditComputerConnections)
    Private Sub EditComputerConnections()
        Dim result = PanelNamedDataSourcesManager.Show(ComputerConnections)
        ' The accepted result is copied to a list, and an empty list becomes Nothing before it is
        ' stored in Config.Common.
        If result.IsAccepted Then ComputerConnections = result.Value.EmptyIfNull.ToList.NullIfEmpty
    End Sub

    Public ReadOnly Property EditMailAccountCommand As New Comando(AddressOf EditMailAccount)
    Private Sub EditMailAccount()
        ' Edits a clone of the current account, or of a new one when none is set, and assigns it
        ' only when the dialog is accepted.
        Dim mail As MailConfiguration = {MailAccount, New MailConfiguration}.FirstNotNull.CronoClone
        If PanelSmtpAccount.Show(mail) Then MailAccount = mail
    End Sub

    Public ReadOnly Property EditGitHubTokenCommand As New Comando(AddressOf EditGitHubToken)
    Private Sub EditGitHubToken()
        Dim token As GitHubToken = {GitHubToken, New GitHubToken}.FirstNotNull.CronoClone
        ' An accepted token whose text is empty clears the setting to Nothing instead of storing
        ' an empty token.
        If PanelGitHubToken.Show(token) Then GitHubToken = If(token.Token.IsNullOrEmpty, Nothing, token)
    End Sub

    Public ReadOnly Property EditAmazonProfileCommand As New Comando(AddressOf EditAmazonProfile)
    Private Sub EditAmazonProfile()
        Dim profile As AmazonProfile = CType({AmazonProfile, New AmazonProfile}.FirstNotNull.CronoClone, AmazonProfile)
        ' The selector's return value is assigned directly, with no acceptance check here.
        AmazonProfile = PanelAmazonProfileSelector.Show(profile)
    End Sub

    Public ReadOnly Property EditNetworkCredentialsCommand As New Comando(AddressOf EditNetworkCredentials)
    Private Sub EditNetworkCredentials()
        Dim result = PanelManageNetworkCredentials.Show(NetworkCredentials)
        ' Follows the same pattern as connections: an accepted empty result is stored as Nothing.
        If result.IsAccepted Then NetworkCredentials = result.Value.EmptyIfNull.ToList.NullIfEmpty
    End Sub

    Public ReadOnly Property EditProxyCommand As New Comando(AddressOf EditProxy)
    Private Sub EditProxy()
        Dim networkProxy As INetworkProxy = {Proxy, New NetworkProxy}.FirstNotNull.CronoClone
        If PanelProxy.Show(networkProxy) Then Proxy = networkProxy
    End Sub

    Public ReadOnly Property ConfigFolderCommand As New Comando(AddressOf ConfigFolder)
    Private Sub ConfigFolder()
        PanelCronoConfigurationFolder.Show()
    End Sub

#End Region

    Public Overloads Shared Function Show(view As PanelGlobalOptionsViews) As Boolean
        Return MostrarVentana(New PanelGlobalOptions(view))
    End Function

    Public Overrides Function GuardarCambios() As Boolean
        ' Every module is checked before anything is written, so one failing module leaves the
        ' stored configuration unchanged.
        If Not CanSaveModules(Modules) Then Return False
        MyBase.GuardarCambios()
        SaveModules(Modules)
        Config.Common.NetworkCredentials = NetworkCredentials
        Config.Common.Servers = Servers
        Config.Common.Connections = ComputerConnections
        ' Save runs after the three collections are copied into Config.Common, so they are
        ' included in what is saved.
        Config.Common.Save()
        ' Named directories live in their own file rather than in Config.Common. An empty set
        ' removes the file; otherwise the file is rewritten with the serialized dictionary.
        If NamedDirectories.IsNullOrEmpty Then
            Directories.NamedDirectoriesFile.DeleteIfExists(Nothing)
        Else
            Directories.NamedDirectoriesFile.WriteText(NamedDirectories.CronoSerialize)
        End If
        ' Localized values are refreshed only when the language differs from the one loaded at
        ' construction.
        If _InitialLanguage <> InterfaceLanguage Then WpfLocalization.LocalizationManager.UpdateValues()
        Return True
    End Function

End Class
End Namespace
