' Proxy settings: type, address and port, and the username, password and domain used to sign in.
Imports Sydadex.Sql

<SDL("PROXY", SerializationModes.IgnoreSecrets)>
Public Interface INetworkProxy

    Property ProxyType As ProxyTypes
    Property Address As String
    Property Username As String
    Property Password As String
    Property Domain As String
    Property Port As Integer

End Interface
