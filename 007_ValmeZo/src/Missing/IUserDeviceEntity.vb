Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IUserDeviceEntity
    Property UserDeviceCode As Integer
    Property DeviceGuid As String
    Property Username As String
    Property Domain As String
    Property OSFullName As String
    Property ComputerName As String
End Interface
