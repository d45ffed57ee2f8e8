' Describes the device and user as an Entity, built from the Device values plus the current user's
' domain from Environment.UserDomainName.
Imports Sydadex.Sql

Public Class CalendarUserDevice
    Inherits Entity
    Implements IUserDevice
    Property UserDeviceCode As Integer Implements IUserDevice.UserDeviceCode
    Property DeviceGuid As String Implements IUserDevice.DeviceGuid
    Property Username As String Implements IUserDevice.Username
    Property Domain As String Implements IUserDevice.Domain
    Property OSFullName As String Implements IUserDevice.OSFullName
    Property ComputerName As String Implements IUserDevice.ComputerName

    Private Shared _Current As CalendarUserDevice
    ''' <summary>
    ''' Builds one shared instance on the first call and returns that same object afterwards. Later
    ''' changes to the Device values or to the domain therefore do not appear in the result until
    ''' _Current is cleared.
    ''' </summary>
    Public Shared Function Current() As CalendarUserDevice
        If _Current Is Nothing Then
            _Current = New CalendarUserDevice With {
                    .UserDeviceCode = Device.UserDeviceCode,
                    .DeviceGuid = Device.DeviceGuid,
                    .OSFullName = Device.OSFullName,
                    .ComputerName = Device.ComputerName,
                    .Username = Device.UserName,
                    .Domain = Environment.UserDomainName
                    }
        End If

        Return _Current

    End Function

End Class
