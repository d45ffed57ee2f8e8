' Lazily loads and caches shared configuration. The common configuration is read from a file, or
' defaulted when reading gives Nothing, and initialized under a lock. The machine configuration is
' created on demand. The server configuration is read from a file. A list of document servers is
' derived from Common.Servers. The shared constructor subscribes to
' CommonConfiguration.ConfigurationChanged, so any change clears the server list and raises
' AvailableDocumentServersChanged. Reload clears only the common and machine caches, so the next
' access to either rebuilds it.
Imports Sydadex.Sql

''' <summary>
''' Rapido acceso a los items de Configuracion
''' </summary>
Public Class Config
    Private Shared _CommonConfiguration As CommonConfiguration
    Private Shared ReadOnly _CommonLock As New Object
    Shared ReadOnly Property Common As CommonConfiguration
        Get
            ' Double-checked locking: the outer test skips the lock once the value is loaded, and
            ' the inner test makes sure only one of several racing threads builds and initializes
            ' it.
            If _CommonConfiguration Is Nothing Then
                SyncLock _CommonLock
                    If _CommonConfiguration Is Nothing Then
                        _CommonConfiguration =
                            Files.CommonConfiguration?.TryReadObject(Of ICommonConfiguration)
                        ' Falls back to a default instance so Common never returns Nothing; Init
                        ' runs on both the loaded and the defaulted path.
                        If _CommonConfiguration Is Nothing Then
                            _CommonConfiguration = New CommonConfiguration
                        End If
                        _CommonConfiguration.Init()
                    End If
                End SyncLock
            End If
            Return _CommonConfiguration
        End Get
    End Property
    ''' <summary>
    ''' Runs once before Config is first used, so change notifications are wired before any cached
    ''' value can go stale.
    ''' </summary>
    Shared Sub New()
        AddHandler CommonConfiguration.ConfigurationChanged, AddressOf OnCommonConfigurationChanged
    End Sub

    Private Shared _AvailableDocumentServers As IEnumerable(Of DocumentServer)
    Public Shared ReadOnly Property AvailableDocumentServers As IEnumerable(Of DocumentServer)
        Get
            ' The cached field and a factory that materializes Common.Servers into a list are
            ' handed to SetIfNull; RaiseAvailableDocumentServersChanged sets the field back to
            ' Nothing.
            Return _AvailableDocumentServers.SetIfNull(Function() Common.Servers.ToList)
        End Get
    End Property

    Private Shared _MachineConfiguration As MachineConfig
    ''' <summary>
    ''' Obtienes los datos de Configuracion local
    ''' </summary>
    Shared ReadOnly Property Machine As MachineConfig
        Get
            ' Built on first access; Reload sets it back to Nothing so the next access creates a
            ' fresh MachineConfig.
            If _MachineConfiguration Is Nothing Then
                _MachineConfiguration = New MachineConfig
            End If
            Return _MachineConfiguration
        End Get
    End Property

    Private Shared _ServerConfiguration As IServerConfiguration
    ''' <summary>
    ''' Obtienes los datos de Configuracion del servidor
    ''' </summary>
    Shared ReadOnly Property Server As ServerConfiguration
        Get
            ' The file is read only while the field is Nothing; if TryReadObject yields Nothing,
            ' every later access tries the read again.
            If _ServerConfiguration Is Nothing Then
                _ServerConfiguration = Files.ServerConfiguration.TryReadObject(Of IServerConfiguration)
            End If
            Return _ServerConfiguration
        End Get
    End Property

    ''' <summary>
    ''' Server configuration and the cached document server list are not cleared here.
    ''' </summary>
    Public Shared Sub Reload()
        _CommonConfiguration = Nothing
        _MachineConfiguration = Nothing
    End Sub

    Public Shared Event AvailableDocumentServersChanged As EventHandler
    Private Shared Sub RaiseAvailableDocumentServersChanged()
        ' Cleared before raising, so handlers that read AvailableDocumentServers get a list
        ' rebuilt from the current Common; the sender is Nothing because the event is shared.
        _AvailableDocumentServers = Nothing
        RaiseEvent AvailableDocumentServersChanged(Nothing, EventArgs.Empty)
    End Sub
    Private Shared Sub OnCommonConfigurationChanged(sender As Object, e As EventArgs)
        RaiseAvailableDocumentServersChanged()
    End Sub
End Class
