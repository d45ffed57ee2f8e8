Imports Sydadex.Sql
Imports System.ComponentModel.DataAnnotations
Imports System.Globalization
Imports System.Net.Mail

''' <summary>
''' Representa la configuración global de todos los módulos.
''' </summary>
Public Class CommonConfiguration : Implements ICommonConfiguration

    ''' <summary>
    ''' Se lanza cuando cambia la configuración.
    ''' </summary>
    Shared Event ConfigurationChanged As EventHandler

    Private _Connections As IEnumerable(Of IDataSource)
    ''' <summary>
    ''' Obtiene o establece la colección de orígenes de datos disponibles.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Connections As IEnumerable(Of IDataSource) Implements ICommonConfiguration.Connections
        Get
            ' Never returns Nothing, but null entries are not removed here as they are for
            ' Servers.
            Return _Connections.EmptyIfNull
        End Get
        Set(value As IEnumerable(Of IDataSource))
            _Connections = value
        End Set
    End Property

    Private _Servers As IEnumerable(Of DocumentServer)
    ''' <summary>
    ''' Obtiene o establece los documentservers disponibles.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Servers As IEnumerable(Of DocumentServer) Implements ICommonConfiguration.Servers
        Get
            ' The getter removes null entries and stores the result as a list in the backing
            ' field, so reading Servers changes it.
            If _Servers IsNot Nothing AndAlso _Servers.ContainsNull Then _Servers = _Servers.SkipNulls.ToList()
            Return _Servers.EmptyIfNull
        End Get
        Set(value As IEnumerable(Of DocumentServer))
            _Servers = value
        End Set
    End Property

    Public Sub New()
        ' Automatic updates are on unless the loaded or assigned configuration turns them off.
        AutoUpdate = True
    End Sub

    Private _InterfaceLanguage As Languages
    ''' <summary>
    ''' Gets or sets the interface language.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    <DefaultValue(Languages.SystemLanguage)>
    Public Property Language() As Languages Implements ICommonConfiguration.Language
        Get
            Return _InterfaceLanguage
        End Get
        Set(value As Languages)
            _InterfaceLanguage = value
            ' Every assignment changes the calling thread's UI culture at once.
            RefreshThreadLanguage()
        End Set
    End Property

    ''' <summary>
    ''' Gets the interface language <see cref="CultureInfo"/>.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property CultureInfo As CultureInfo
        Get
            ' SystemLanguage maps to the current formatting culture; any other value comes from
            ' the culture code attached to the enum member.
            Return If(Language = Languages.SystemLanguage, CurrentThread.SystemCulture, Language.CodeAttribute.ToCultureInfo)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the default document scanner.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property DefaultScanner As String Implements ICommonConfiguration.DefaultScanner

    ''' <summary>
    ''' Gets or sets if automatic updates are enabled.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property AutoUpdate As Boolean Implements ICommonConfiguration.AutoUpdate

    ''' <summary>
    ''' Gets or sets the default text editor.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property DefaultTextEditor As IO.FileInfo Implements ICommonConfiguration.DefaultTextEditor

    ''' <summary>
    ''' Gets or sets bak files directory.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property BakDirectory As IO.DirectoryInfo Implements ICommonConfiguration.BakDirectory

    ''' <summary>
    ''' Gets or sets the common mail account.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property MailAccount As MailConfiguration Implements ICommonConfiguration.MailAccount

    ''' <summary>
    ''' Gets or sets the common github login information.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property GitHubToken As IGitHubToken Implements ICommonConfiguration.GitHubToken

    ''' <summary>
    ''' Gets or sets the Amazon cli account login information.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property AmazonProfile As IAmazonProfile Implements ICommonConfiguration.AmazonProfile

    Private _NetworkCredentials As IEnumerable(Of HostNetworkCredentials)
    ''' <summary>
    ''' Gets or sets the common network credentials for the the specified Host.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property NetworkCredentials As IEnumerable(Of HostNetworkCredentials) Implements ICommonConfiguration.NetworkCredentials
        Get
            Return _NetworkCredentials
        End Get
        Set(value As IEnumerable(Of HostNetworkCredentials))
            _NetworkCredentials = value
            ' CredentialsProvider is rebuilt on every assignment, so credentials take effect
            ' without calling Save.
            Me.SetNetworkCredentials()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the server proxy configuration for networks credentials
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Proxy As INetworkProxy Implements ICommonConfiguration.Proxy

    ''' <summary>
    ''' Guarda los valores de configuración.
    ''' </summary>
    Public Sub Save()
        Dim fi = Files.CommonConfiguration
        Try
            fi.SaveObject(Of ICommonConfiguration)(Me)
        Catch ex As Exception
            ' The file is passed along so the message names the path that failed.
            Throw New SaveConfigException(fi, ex)
        End Try
        ' Init and the event run only after a successful write; a failed save raises neither.
        Init()
        ' The sender is the configuration file, not this instance.
        RaiseEvent ConfigurationChanged(Files.CommonConfiguration, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Initializes the common configuration and all its parameters. 
    '''  - The default network credentials.
    '''  - The server proxy configuration for networks credentials
    ''' </summary>
    Public Sub Init()
        SetNetworkCredentials()
        NetworkProxy.ConfigureProxy()
    End Sub

    ''' <summary>
    ''' Establece las credenciales de red por defecto.
    ''' </summary>
    Public Sub SetNetworkCredentials()
        Dim dict = New StringDictionary(Of Net.NetworkCredential)
        ' Null entries are skipped, as are entries without a host or a user name.
        For Each n In Me.NetworkCredentials.EmptyIfNull.SkipNulls
            Dim key = n?.Host?.Host
            If key.IsNotNullOrEmpty AndAlso n.Username.IsNotNullOrEmpty Then
                dict.Add(key, New Net.NetworkCredential(n.Username, n.Password))
            End If
        Next
        ' When no entry qualifies, CredentialsProvider becomes Nothing rather than an empty
        ' dictionary.
        Sydadex.Sql.Globals.CredentialsProvider = dict.NullIfEmpty
    End Sub

    ''' <summary>
    ''' Adds a new data source connection and saves the configuration.
    ''' </summary>
    ''' <param name="ds"></param>
    Public Sub AddConnection(ds As IDataSource)
        ' Connections is changed before Save, so if Save throws, the new connection stays in
        ' memory but is not on disk.
        Connections = Connections.Attach(ds)
        Save()
    End Sub

    Public Sub RefreshThreadLanguage()
        ' This affects only the calling thread. Other threads keep their own UI culture.
        CurrentThread.CurrentUICulture = CultureInfo
    End Sub


    ''' <summary>
    ''' Gets a connection previously defined inside the configuration by its name. 
    ''' If the connection is not found a nothing value is obtained.
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Function GetNamedConnection(name As String) As IDataSource
        ' The first match wins, and Nothing is returned when no connection has that name.
        Return Connections.Where(Function(c) c.Name = name).FirstOrDefault
    End Function

End Class
