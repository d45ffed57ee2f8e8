' Application-wide settings: data connections and document servers, language and updates, the
' default editor and backup folder, mail, GitHub and Amazon credentials, per-host network
' credentials and a proxy.
Imports Sydadex.Sql
Imports System.IO

Public Interface ICommonConfiguration

    Property Connections As IEnumerable(Of IDataSource)
    Property Servers As IEnumerable(Of DocumentServer)
    Property DefaultScanner As String
    Property Language As Languages
    Property AutoUpdate As Boolean
    Property DefaultTextEditor As FileInfo
    Property BakDirectory As DirectoryInfo
    Property MailAccount As MailConfiguration
    Property GitHubToken As IGitHubToken
    Property AmazonProfile As IAmazonProfile
    Property NetworkCredentials As IEnumerable(Of HostNetworkCredentials)
    Property Proxy As INetworkProxy

End Interface
