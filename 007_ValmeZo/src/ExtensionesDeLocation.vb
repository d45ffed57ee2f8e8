' Extension helpers for ILocation. Identity, containment and relative paths are decided by
' comparing Localizator strings. Authorizations are collected by walking from the root ancestor
' down to the location. Each level's own rules are read from a .metadata file or from a config
' file header, and are kept in AuthorizationsCache.Dictionary under the location's Localizator.
' Other helpers resolve the config file, lock local files, render a display's HTML and turn
' GitHub-style custom uris into github.com links.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Xml.Linq


Public Module ExtensionesDeLocation

    <Extension()>
    Public Function IsSameLocation(location1 As ILocation, location2 As ILocation) As Boolean
        ' The same reference, including both being Nothing, counts as the same location before any
        ' Localizator is read.
        If location1 Is location2 Then Return True
        If location1 Is Nothing Or location2 Is Nothing Then Return False
        Return location1.Localizator = location2.Localizator
    End Function

    <Extension()>
    Public Function IsNullOrEmpty(location As ILocation) As Boolean
        Return location Is Nothing OrElse location.Localizator.IsNullOrEmpty
    End Function

    <Extension()> _
    Public Function FindDocumentServer(location As ILocation) As DocumentServer
        ' Gives the first configured server whose DirectoryLocation contains the location, or
        ' Nothing when no server matches.
        Return ValmeZo.Config.AvailableDocumentServers.Where(
            Function(x As DocumentServer) x.DirectoryLocation.Contains(location)).FirstOrDefault()
    End Function

    <Extension()> _
    Public Function IsLocal(location As ILocation) As Boolean
        Return TypeOf location Is FileInfoLocation OrElse TypeOf location Is DirectoryInfoLocation
    End Function

    <Extension()> _
    Public Function IsAmazon(location As ILocation) As Boolean
        ' The null-conditional chain passes a Nothing uri on when the location or its Localizator
        ' is Nothing, instead of throwing here.
        Return ExtensionesDeUri.HasAmazonProtocol(location?.Localizator?.ToUri)
    End Function

    <Extension()> _
    Public Function IsGitHub(location As ILocation) As Boolean
        Return ExtensionesDeUri.HasGithubProtocol(location?.Localizator?.ToUri)
    End Function

    <Extension()> _
    Public Function Exists(location As ILocation) As Boolean
        Return location.Exists
    End Function

    <Extension()> _
    Public Function Name(location As ILocation) As String
        ' Files give their file name and directories their directory name; any other location kind
        ' gives an empty string.
        NotExpectedException.AssertNotNullReference(Of ILocation)(location, NameOf(location))
        If TypeOf location Is FileLocation Then Return CType(location, FileLocation).FileName
        If TypeOf location Is IDirectoryLocation Then Return CType(location, IDirectoryLocation).DirectoryName
        Return String.Empty
    End Function

#Region "Authorizations"

    <Extension()>
    Public Function TryAuthorizations(location As ILocation) As IEnumerable(Of IAuthorization)
        ' Used as the result when the lookup inside [Try] fails, so a failure yields a deny-only
        ' list.
        Dim Default_ = New List(Of IAuthorization)({AuthenticatedUser.DefaultDeny})
        ' ToList forces the lazy Authorizations iterator to run inside [Try], so errors while
        ' walking the parents are caught here and not later by the caller.
        Return [Try](Of List(Of IAuthorization))(Function() location.CachedAuthorizations.ToList(), Default_)
    End Function

    <Extension>
    Public Function CachedAuthorizations(location As ILocation) As IEnumerable(Of IAuthorization)
        Return Authorizations(location, False)
    End Function

    <Extension()>
    Public Function CurrentAuthorizations(location As ILocation) As IEnumerable(Of IAuthorization)
        Return Authorizations(location, True)
    End Function

    <Extension()>
    Public Function CachedOwnAuthorizations(location As ILocation) As IEnumerable(Of IAuthorization)
        Return OwnAuthorizations(location, False)
    End Function

    <Extension()>
    Public Function CurrentOwnAuthorizations(location As ILocation) As IEnumerable(Of IAuthorization)
        Return OwnAuthorizations(location, True)
    End Function

    ''' <summary>
    ''' Reads only this location's own rules. With forceUpdate False a cached entry wins; with True
    ''' the source is always reread and the entry overwritten.
    ''' </summary>
    Private Function OwnAuthorizations(location As ILocation, forceUpdate As Boolean) As IEnumerable(Of IAuthorization)
        Dim Dict = AuthorizationsCache.Dictionary
        Dim values As List(Of IAuthorization) = Nothing
        If Not forceUpdate AndAlso Dict.TryGetValue(location.Localizator, values) Then Return values

        Dim result As IEnumerable(Of IAuthorization) = {}
        ' A missing location gets an empty list, which is still cached below.
        If Not location.Exists() Then
            result = {}
        ElseIf TypeOf location Is FileLocation AndAlso CType(location, FileLocation).FileExtension = FileExtensions.metadata Then
            result = CType(location, FileLocation).TryReadAllText.TryReadProperty(Of IEnumerable(Of IAuthorization))("Authorizations")
        Else
            result = ConfigFile(location).TryReadHeaderProperty(Of IEnumerable(Of IAuthorization))("Auth")
        End If
        ' The cache always holds a non-null list, but a fresh read returns result as read, which
        ' may be Nothing. Authorizations applies EmptyIfNull for that reason.
        Dict(location.Localizator) = result.EmptyIfNull.ToList()
        Return result
    End Function

    ''' <summary>
    ''' Recursion yields the ancestors' rules first. For x/a/f it yields the rules of the topmost
    ''' ancestor, then x/a, then f's own rules, and stops when ParentDirectory gives Nothing.
    ''' </summary>
    Private Iterator Function Authorizations(location As ILocation, forceUpdate As Boolean) As IEnumerable(Of IAuthorization)
        If location Is Nothing Then Return
        For Each auth In Authorizations(location.ParentDirectory(), forceUpdate)
            Yield auth
        Next
        For Each item In OwnAuthorizations(location, forceUpdate).EmptyIfNull
            Yield item
        Next
    End Function

#End Region

#Region "Specific"

    <Extension>
    Public Function ConfigFile(location As ILocation) As FileLocation
        ' Anything that is not a directory is cast to FileLocation, so any other location kind
        ' throws InvalidCastException.
        If TypeOf location Is IDirectoryLocation Then Return CType(location, IDirectoryLocation).ConfigFile
        Return CType(location, FileLocation)
    End Function

#End Region
    <Extension()>
    Public Function ConfigFile(dir As IDirectoryLocation) As FileLocation
        Return dir.Combine("directory.config")
    End Function

    <Extension>
    Public Function RelativePathFromRoot(inside As ILocation, root As IDirectoryLocation) As String
        ' Contained locations get a leading "/" added to their relative path; others give Nothing.
        If inside.IsContained(root) Then
            Return $"/{inside.RelativePathFrom(root)}"
        Else
            Return Nothing
        End If
    End Function

    <Extension>
    Public Function RelativePathFrom(inside As ILocation, root As IDirectoryLocation) As String
        Return root.RelativePath(inside)
    End Function

    <Extension>
    Public Function RelativePath(root As IDirectoryLocation, insideLocation As ILocation) As String
        ' Example: root "x/docs" and inside "x/docs/a/b.md" give the remainder "/a/b.md", then
        ' "a/b.md". A location outside the root gives its whole Localizator unchanged.
        If insideLocation.IsContained(root) Then
            Return insideLocation.Localizator.Substring(root.Localizator.Length).TrimStartingSlash.ToWebSlashes
        Else
            Return insideLocation.Localizator
        End If
    End Function

    <Extension()>
    Public Function ParentDirectories(Location As ILocation) As IEnumerable(Of IDirectoryLocation)
        Dim parent = Location.ParentDirectory()
        If parent IsNot Nothing Then
            Return ParentDirectories(parent).EmptyIfNull.Concat({parent})
        End If
        Return {}
    End Function

    <Extension()>
    Public Function ParentDirectoriesIncludingMe(dir As IDirectoryLocation) As IEnumerable(Of IDirectoryLocation)
        Return dir.ParentDirectories.Concat({dir})
    End Function

    <Extension()> _
    Public Function IsContained(location As ILocation, root As IDirectoryLocation) As Boolean
        ' Containment is a plain prefix test on the Localizator strings, so a location counts as
        ' contained in itself.
        If location Is Nothing Or root Is Nothing Then Return False
        Return location.Localizator.StartsWith(root.Localizator)
    End Function

    Public Function IfIsContianedIn(file As FileLocation, root As IDirectoryLocation) As FileLocation
        If file.IsContained(root) Then Return file
        Return Nothing
    End Function

    <Extension()> _
    Public Function IsContained(uri As Uri, base As Uri) As Boolean
        ' Compares the string forms of the two uris by prefix.
        Return uri.ToString.StartsWith(base.ToString)
    End Function

    <Extension()> _
    Public Function IsEncrypted(location As FileLocation) As Boolean
        ' A missing file counts as not encrypted, so the header is read only when the file exists.
        If Not location.Exists Then Return False
        Return location.YamlHeader.IsEncrypted
    End Function

    <Extension()> _
    Public Function IfExists(Of T As ILocation)(file As T) As T
        ' Gives Nothing when the location does not exist, so callers can chain on existence.
        If file.Exists Then Return file
        Return Nothing
    End Function

    <Extension()>
    Public Sub LockFileIfIsLocal(location As ILocation)
        ' Only FileInfoLocation is locked; every other location type is ignored.
        If Not TypeOf location Is FileInfoLocation Then Exit Sub
        CType(location, FileInfoLocation).File.LockFile()
    End Sub

    <Extension()>
    Public Sub UnLockFileIfIsLocal(location As ILocation)
        If Not TypeOf location Is FileInfoLocation Then Exit Sub
        CType(location, FileInfoLocation).File.UnLockFile()
    End Sub

    Public Function NiceMarkdownTransform(display As IDisplay) As XDocument
        Dim options = New MarkdownOptions()
        ' DevExpress references are added to the options before the display's HTML elements go
        ' through NiceTemplate.
        options.AddDevExpressReferences()
        Return display.HtmlElements.NiceTemplate(options)
    End Function

    <Extension>
    Public Function NotCustomUri(location As ILocation) As Uri
        Dim uri = location.Localizator.ToUri
        If uri.HasGithubProtocol Then
            Dim user = uri.Host.Split(".").First
            Dim proj = uri.Host.Split(".").Last
            Dim repo = uri.Host.Split(".").Skip(1).AllButLast.Join(".")
            Dim type = If(TypeOf location Is FileLocation, "blob", "tree")
            Return $"https://github.com/{user}/{repo}/{type}/{proj}/{uri.AbsolutePath.TrimStartingSlash}".ToUri
        Else
            Return uri
        End If
    End Function

End Module
