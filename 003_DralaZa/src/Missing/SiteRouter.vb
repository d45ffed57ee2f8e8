' Plain stand-in for the router of the product's site server (its site engine is not rebuilt here; see
' ValmeZo's SiteServer stand-in): the site is a local directory answered as it is. Its pages (.html,
' .htm) are the parameterless routes, addressed by their path in the site; its root folders that
' hold no page are resources folders, copied as they are. Only the members CREATE STATIC WEB calls.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports Sydadex.Sql

Public Class SiteRouter
    Inherits SiteServer

    Private Shared ReadOnly Root As New Uri("http://localhost/")

    Public Sub New(site As DirectoryInfo)
        MyBase.New(site)
    End Sub

    ''' <summary>Every page of the site outside its resources folders.</summary>
    Public ReadOnly Property ParameterlessRoutes As IEnumerable(Of Uri)
        Get
            Dim resources = Directory.GetResourcesDirectories.ToList
            Return Directory.EnumerateFiles("*", SearchOption.AllDirectories).
                Where(Function(f) IsPage(f) AndAlso Not resources.Any(Function(r) IsInside(f.FullName, r))).
                OrderBy(Function(f) f.FullName).
                Select(Function(f) New Uri(Path.GetRelativePath(Directory.FullName, f.FullName).Replace("\"c, "/"c), UriKind.Relative)).ToList
        End Get
    End Property

    ''' <summary>The answer of the site to the request; a relative address is read from the site's root.</summary>
    Public Shadows Function GetResponse(request As ServerRequest, isInternal As Boolean) As Net.Http.HttpResponseMessage
        Dim uri = request.RequestedUri
        If Not uri.IsAbsoluteUri Then uri = New Uri(Root, uri)
        Return MyBase.GetResponse(New ServerRequest(uri, request.User), isInternal)
    End Function

    ''' <summary>The route of the path (a file or folder of the site); Nothing when the site has no such path.</summary>
    Public Function GetRoute(path As String) As SiteRoute
        Dim full = FullPath(path)
        If full Is Nothing OrElse Not (File.Exists(full) OrElse IO.Directory.Exists(full)) Then Return Nothing
        Return New SiteRoute With {.IsResourcesDirectory = Directory.GetResourcesDirectories.Any(Function(r) IsInside(full, r))}
    End Function

    ''' <summary>Whether the path is a file of the site.</summary>
    Public Function Exists(path As String) As Boolean
        Dim full = FullPath(path)
        Return full IsNot Nothing AndAlso File.Exists(full)
    End Function

    Private Function FullPath(path As String) As String
        Dim full = IO.Path.GetFullPath(IO.Path.Combine(Directory.FullName, If(path, "").Replace("\"c, "/"c).TrimStart("/"c)))
        Return If(full.StartsWith(Directory.FullName, StringComparison.Ordinal), full, Nothing)
    End Function

    Friend Shared Function IsPage(file As FileInfo) As Boolean
        Return {".html", ".htm"}.Contains(file.Extension.ToLowerInvariant)
    End Function

    Private Shared Function IsInside(path As String, directory As DirectoryInfo) As Boolean
        Return path.StartsWith(directory.FullName.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar, StringComparison.Ordinal) OrElse path = directory.FullName
    End Function
End Class

''' <summary>A route of a site: a page, or a file of a resources folder.</summary>
Public Class SiteRoute
    Public Property IsResourcesDirectory As Boolean
End Class

Public Module ExtensionesDeSiteDirectory

    ''' <summary>The folders of the site's root that hold no page.</summary>
    <Extension>
    Public Function GetResourcesDirectories(site As DirectoryInfo) As IEnumerable(Of DirectoryInfo)
        Return site.GetDirectories.Where(Function(folder) Not folder.EnumerateFiles("*", SearchOption.AllDirectories).Any(AddressOf SiteRouter.IsPage)).ToList
    End Function

    ''' <summary>Copies the resources folder, under its own name, into the output folder.</summary>
    <Extension>
    Public Sub CopyResourcesDirectoryTo(resources As DirectoryInfo, output As DirectoryInfo)
        For Each file In resources.EnumerateFiles("*", SearchOption.AllDirectories)
            Dim destination = Path.Combine(output.FullName, resources.Name, Path.GetRelativePath(resources.FullName, file.FullName))
            IO.Directory.CreateDirectory(Path.GetDirectoryName(destination))
            file.CopyTo(destination, True)
        Next
    End Sub

End Module
