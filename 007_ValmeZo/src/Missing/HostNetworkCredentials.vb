''' <summary>
''' The user and password the program sends to one host (CommonConfiguration.NetworkCredentials).
''' </summary>
Public Class HostNetworkCredentials
    Public Property Host As Uri
    Public Property Username As String
    <JsonEncrypted> Public Property Password As String
End Class
