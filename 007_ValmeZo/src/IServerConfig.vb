Imports System.Collections.Generic
Imports Sydadex.Sql

''' <summary>
''' Esta interfaz nos permite obtener la configuración a nivel de usuario y aplicación
''' </summary>
<SDL("SERVER CONFIGURATION")>
Public Interface IServerConfig
    ''' <summary>
    ''' Read-only view of a server's configuration: its user, machine, versions, log settings
    ''' and bindings.
    ''' </summary>
    ReadOnly Property BaseUri As Uri
    ReadOnly Property StartupTime As String
    ReadOnly Property User As AuthenticatedUser
    ReadOnly Property ComputerName As String
    ReadOnly Property Version As String
    ''' <summary>
    ''' VersionDate is a Date, while Version and RenreVoVersion are plain strings.
    ''' </summary>
    ReadOnly Property VersionDate As Date
    ReadOnly Property RenreVoVersion As String
    ReadOnly Property DeviceGuid As String
    ReadOnly Property Arquitecture As String
    ReadOnly Property OSFullName As String

    ReadOnly Property IsLogEnabled As Boolean
    ReadOnly Property LogDataBase As String
    ReadOnly Property LogDatabaseStatus As String

    ''' <summary>
    ''' A Uri here, while IServer.LogsUrl is a string.
    ''' </summary>
    ReadOnly Property LogsUrl As Uri

    ReadOnly Property Bindings As IEnumerable(Of IBindingInfo)
End Interface
