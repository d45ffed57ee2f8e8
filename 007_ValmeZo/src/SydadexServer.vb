' Describes a Sydadex server: identity, current user, the URL templates the other part of the
' class fills in for requests, and error lists. Catalogs and query reports appear twice over the
' same stored values: privately as the IServer interface members and publicly as views typed with
' the concrete classes. Setting either view replaces what the other returns, because both read and
' write the private properties.
Imports Sydadex.Sql

Partial Public Class SydadexServer
    Implements IServer

    Public Property ServerAddress As Uri Implements IServer.ServerAddress
    Public Property SydadexServerVersion As String Implements IServer.SydadexServerVersion
    Public Property Name As String Implements IServer.Name
    Public Property CurrentUser As String Implements IServer.CurrentUser
    Public Property CurrentUserGroups As IEnumerable(Of String) Implements IServer.CurrentUserGroups
    Public Property ActiveDirectoryRoot As String Implements IServer.ActiveDirectoryRoot
    Public Property ServerDomainName As String Implements IServer.ServerDomainName
    Public Property IisUserDomainName As String Implements IServer.IisUserDomainName
    ''' <summary>
    ''' These private interface implementations are the only storage for the two lists.
    ''' </summary>
    Private Property _Catalogs As IEnumerable(Of ICatalogDefinition) Implements IServer.Catalogs
    Private Property _QueryReports As IEnumerable(Of IQueryReportDefinition) Implements IServer.QueryReports
    Public Property Catalogs As IEnumerable(Of CatalogDefinition)
        Get
            ' Each item is cast as it is enumerated, so an item of another ICatalogDefinition type
            ' throws InvalidCastException at that point; Nothing reads as an empty sequence.
            Return If(_Catalogs IsNot Nothing, _Catalogs.Select(Function(cat) CType(cat, CatalogDefinition)), {})
        End Get
        Set
            _Catalogs = Value
        End Set
    End Property

    Public Property QueryReports As IEnumerable(Of QueryReportDefinition)
        Get
            Return If(_QueryReports IsNot Nothing, _QueryReports.Select(Function(qr) CType(qr, QueryReportDefinition)), {})
        End Get
        Set
            _QueryReports = Value
        End Set
    End Property

    Public Property DataUrl As String Implements IServer.DataUrl
    Public Property SchemaUrl As String Implements IServer.SchemaUrl
    Public Property DataWithSchemaUrl As String Implements IServer.DataWithSchemaUrl
    Public Property CheckAccessTypeUrl As String Implements IServer.CheckAccessTypeUrl
    Public Property AccessibleTreeUrl As String Implements IServer.AccessibleTreeUrl
    Public Property SaveFileUrl As String Implements IServer.SaveFileUrl
    Public Property LogsUrl As String Implements IServer.LogsUrl
    Public Property InfoUrl As String Implements IServer.InfoUrl
    Public Property SintaxErrors As IEnumerable(Of String) Implements IServer.SintaxErrors
    Public Property FileErrors As IEnumerable(Of String) Implements IServer.FileErrors

    ''' <summary>
    ''' Always returns Device.DeviceGuid; assigned values are ignored.
    ''' </summary>
    Public Property DeviceGuid As String Implements IServer.DeviceGuid
        Get
            Return Device.DeviceGuid
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' Tag name that QueryUrl writes in front of the query text to carry the catalog address.
    ''' </summary>
    Public Const QueryCatalogTag As String = "CATALOGURI"
End Class
