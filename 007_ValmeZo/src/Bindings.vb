' Maps an incoming URI to one of several site servers built from directories and forwards the
' request to it, answering Not Implemented when no site is found. The constructor builds a
' SiteServer for each directory and keeps only the enabled ones, appending the enabled default
' site last so that host matching tries every other site before it. In development mode the URI is
' ignored: the first kept site is always chosen and flagged as being in development.
Imports Sydadex.Sql
Imports System.Net.Http
Imports System.Runtime.CompilerServices

Public Class Bindings
    Private ReadOnly Sites As List(Of SiteServer)
    Private ReadOnly IsWebSiteDevelopment As Boolean
    Public ReadOnly Property DefaultSite As SiteServer

    Sub New(directories As IEnumerable(Of IO.DirectoryInfo), isWebSiteDevelopment As Boolean)
        Dim allSites As List(Of SiteServer) = directories.Select(Function(dir) New SiteServer(dir)).ToList
        Sites = allSites.Where(Function(s) s.IsEnabled AndAlso Not s.IsDefaultSite).ToList
        ' Only the first enabled default site is kept; any further enabled sites marked as default
        ' are dropped from the list entirely.
        _DefaultSite = allSites.Where(Function(s) s.IsEnabled AndAlso s.IsDefaultSite).FirstOrDefault
        If DefaultSite IsNot Nothing Then
            Sites.Add(DefaultSite)
        End If
        Me.IsWebSiteDevelopment = isWebSiteDevelopment
    End Sub

    Sub New(directories As IEnumerable(Of IO.DirectoryInfo))
        Me.New(directories, False)
    End Sub

    Public Function GetSite(uri As Uri) As SiteServer
        If uri Is Nothing Then Return Nothing

        If IsWebSiteDevelopment Then
            ' With at least one other enabled site, this is the first non-default site; the
            ' default site is chosen only when it is the sole entry.
            GetSite = Sites.FirstOrDefault
            ' The flag is set on the shared SiteServer instance, so it stays set for every later
            ' request that reaches this site.
            If GetSite IsNot Nothing Then GetSite.IsWebSiteDevelopment = True
        Else
            ' Sites are tried in list order, so a non-default site whose host configuration
            ' accepts the URI wins over the default site.
            GetSite = Sites.Where(Function(s) s.Config.Host.Contains(uri)).FirstOrDefault
        End If

    End Function

    Public Function GetResponse(uri As Uri) As HttpResponseMessage
        Dim site As SiteServer = Me.GetSite(uri)
        If site IsNot Nothing Then
            Return site.GetResponse(uri)
        Else
            ' Unmatched URIs get a 501 response instead of an exception, and the same happens in
            ' the ServerRequest overload below.
            Return System.Net.HttpStatusCode.NotImplemented.ToHttpResponseMessage(Nothing)
        End If
    End Function

    Public Function GetResponse(req As ServerRequest) As HttpResponseMessage
        Dim site As SiteServer = Me.GetSite(req.RequestedUri)
        If site IsNot Nothing Then
            Return site.GetResponse(req, True)
        Else
            Return System.Net.HttpStatusCode.NotImplemented.ToHttpResponseMessage(Nothing)
        End If
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Sites.Count
        End Get
    End Property

End Class
