' Describes one server as a whole. It covers its name and address and the catalogs and query
' reports it holds. It also covers the connected user, that user's groups and domains, and the
' device id. Finally, it holds the endpoint addresses for data, schema, files, logs and access
' checks, and two lists of collected error messages.
Imports System.Collections.Generic
Imports Sydadex.Sql

<SDL("SERVER")>
Public Interface IServer
    Property Name As String

#Region "Conection"

    Property ServerAddress As Uri

    Property Catalogs As IEnumerable(Of ICatalogDefinition)
    Property QueryReports As IEnumerable(Of IQueryReportDefinition)

#End Region

#Region "User info"
    Property CurrentUser As String
    Property CurrentUserGroups As IEnumerable(Of String)
    Property SydadexServerVersion As String
    Property ActiveDirectoryRoot As String
    Property ServerDomainName As String
    Property IisUserDomainName As String
    Property DeviceGuid As String

#End Region

#Region "Urls"

    Property DataUrl As String
    Property SchemaUrl As String
    Property DataWithSchemaUrl As String
    Property AccessibleTreeUrl As String
    Property SaveFileUrl As String
    Property LogsUrl As String
    Property InfoUrl As String
    Property CheckAccessTypeUrl As String

#End Region

    Property SintaxErrors As IEnumerable(Of String)
    Property FileErrors As IEnumerable(Of String)
End Interface
