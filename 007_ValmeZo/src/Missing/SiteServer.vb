' Plain stand-in for the product's site server (its web host is not rebuilt here): a site is a local
' directory whose files are answered as they are; only the members Bindings calls.
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.CompilerServices

Public Class SiteServer
    Public ReadOnly Property Directory As DirectoryInfo
    Public ReadOnly Property Config As BindingConfiguration
    Public Property IsWebSiteDevelopment As Boolean

    Sub New(dir As DirectoryInfo)
        Me.Directory = dir
        Me.Config = New BindingConfiguration(dir)
    End Sub

    Public ReadOnly Property IsEnabled As Boolean
        Get
            Return Me.Config.IsEnabled AndAlso Me.Directory.Exists
        End Get
    End Property

    ''' <summary>
    ''' The site bound to every host ("*").
    ''' </summary>
    Public ReadOnly Property IsDefaultSite As Boolean
        Get
            Return Me.Config.Host = "*"
        End Get
    End Property

    Public Function GetResponse(uri As Uri) As HttpResponseMessage
        Dim relative = Uri.UnescapeDataString(uri.AbsolutePath).TrimStart("/"c)
        Dim path = IO.Path.GetFullPath(IO.Path.Combine(Me.Directory.FullName, relative))
        If IO.Directory.Exists(path) Then path = IO.Path.Combine(path, "index.html")
        ' Nothing outside the site's directory is answered.
        If Not path.StartsWith(Me.Directory.FullName, StringComparison.Ordinal) Then Return Net.HttpStatusCode.NotFound.ToHttpResponseMessage
        Return New FileInfoLocation(New FileInfo(path)).ToHttpResponseMessage
    End Function

    Public Function GetResponse(req As ServerRequest, isInternal As Boolean) As HttpResponseMessage
        Return Me.GetResponse(req.RequestedUri)
    End Function
End Class

''' <summary>
''' A request made to a site on behalf of a user.
''' </summary>
Public Class ServerRequest
    Public ReadOnly Property RequestedUri As Uri
    Public ReadOnly Property User As AuthenticatedUser

    Sub New(uri As Uri, user As AuthenticatedUser)
        Me.RequestedUri = uri
        Me.User = user
    End Sub
End Class

Friend Module ExtensionesDeSiteHost
    ''' <summary>
    ''' A binding's Host ("*" or a host name) claims the uri when it is "*" or the uri's host.
    ''' </summary>
    <Extension>
    Friend Function Contains(host As String, uri As Uri) As Boolean
        Return host = "*" OrElse String.Equals(host, uri.Host, StringComparison.OrdinalIgnoreCase)
    End Function
End Module
