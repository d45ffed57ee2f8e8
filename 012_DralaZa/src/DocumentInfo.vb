' Holds the catalog and data-source details shared by document summaries. When the catalog uses
' server endpoints, only the endpoint URL describes where the data lives. Otherwise, the active
' data source's type name and database name are recorded as well.
Imports ValmeZo
Imports Sydadex.Sql

Public MustInherit Class DocumentInfo
    Property CatalogGuid As String
    Property CatalogLocation As String
    Property UsesServerEndPoints As Boolean?
    Property ServerEndPoint As String
    Property DataSourceType As String
    Property DatabaseName As String
    Private _Server As String = Nothing

    Public Function ServerInfo() As String
        Try
            ' Appends "info" to the endpoint URL and downloads that text. With no endpoint the
            ' result is Nothing, and any exception's message is returned as text instead of being
            ' thrown.
            Return ServerEndPoint?.ToUri.CombineUrl("info").DownloadString(0)
        Catch ex As Exception
            Return ex.FullMessage
        End Try
    End Function

    Sub New(catalogDefinition As ICatalogDefinition, cat As ICommonCatalog)
        If catalogDefinition IsNot Nothing Then
            CatalogGuid = catalogDefinition?.Guid
            CatalogLocation = catalogDefinition.Localizator
        End If

        If cat IsNot Nothing Then
            UsesServerEndPoints = cat.UsesServerEndPoints
            ServerEndPoint = cat.ServerEndpoints?.ServerUrl?.ToString
            ' ServerEndPoint is copied either way, but data source details are only read for
            ' catalogs that do not use endpoints.
            If Not cat.UsesServerEndPoints Then
                Dim ds = cat.ActiveDataSource.ActualDatasource
                DataSourceType = ds?.GetType.SdlName
                DatabaseName = ds?.DatabaseName
            End If
        End If

    End Sub
End Class
