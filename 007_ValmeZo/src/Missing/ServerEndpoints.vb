''' <summary>
''' Addresses a catalog's queries go to when it runs through a server instead of a direct connection
''' (the SERVER ENDPOINTS block). SqlUrl, DataUrl, DataWithoutSchematUrl and SchemaUrl are format
''' strings whose {0} receives the zipped query.
''' </summary>
Public Class ServerEndpoints
    Implements IServerEndpoint

    Public Property ServerUrl As Uri Implements IServerEndpoint.ServerUrl
    Public Property ConnectionName As String Implements IServerEndpoint.ConnectionName
    Public Property DataUrl As String Implements IServerEndpoint.DataUrl
    Public Property SqlUrl As String Implements IServerEndpoint.SqlUrl
    Public Property DataWithoutSchematUrl As String Implements IServerEndpoint.DataWithoutSchematUrl
    Public Property SchemaUrl As String Implements IServerEndpoint.SchemaUrl
    Public Property User As AuthenticatedUser Implements IServerEndpoint.User
    Public Property ServerDomainName As String Implements IServerEndpoint.ServerDomainName
    Public Property IisUserDomainName As String Implements IServerEndpoint.IisUserDomainName
    Public Property BellaLinMinimumSupportedVersion As String Implements IServerEndpoint.BellaLinMinimumSupportedVersion
End Class
