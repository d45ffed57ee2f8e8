' Describes the current user's device. One shared instance is built lazily from the Device helper
' and the environment's user domain name.
Imports Sydadex.Sql

Public Class UserDeviceEntity
    Inherits Entity
    Implements IUserDeviceEntity

    Private Shared _Current As UserDeviceEntity
    ''' <summary>
    ''' The first call builds and caches the instance. Every later call returns that same object, so
    ''' its values are read only once and later changes to the device or user are not reflected.
    ''' </summary>
    Public Overloads Shared Function Current() As UserDeviceEntity
        If _Current Is Nothing Then
            _Current = New UserDeviceEntity() With {
                .UserDeviceCode = Device.UserDeviceCode,
                .DeviceGuid = Device.DeviceGuid,
                .OSFullName = Device.OSFullName,
                .ComputerName = Device.ComputerName,
                .Username = Device.UserName(),
                .Domain = System.Environment.UserDomainName
            }
        End If

        Return _Current
    End Function

    Public Property UserDeviceCode As Integer Implements IUserDeviceEntity.UserDeviceCode
    Public Property DeviceGuid As String Implements IUserDeviceEntity.DeviceGuid
    Public Property Username As String Implements IUserDeviceEntity.Username
    Public Property Domain As String Implements IUserDeviceEntity.Domain
    Public Property OSFullName As String Implements IUserDeviceEntity.OSFullName
    Public Property ComputerName As String Implements IUserDeviceEntity.ComputerName

End Class
