Imports Octokit
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Address of a branch of a GitHub repository, as gitlocal:// writes it:
''' github://owner.repository.branch/path (the repository name may hold dots).
''' </summary>
Friend Class GitHubAddress
    Public Owner As String
    Public Name As String
    Public Branch As String
    Public Path As String

    ''' <summary>
    ''' The branch is always the last label and the owner the first, so neither can hold a dot; the
    ''' labels between them are joined back into the name. For example,
    ''' owner.lib.core.dev/docs/a%20b.md gives owner "owner", name "lib.core", branch "dev" and path
    ''' "docs/a b.md". Fewer than three labels throws.
    ''' </summary>
    Public Sub New(uri As Uri)
        Dim labels = uri.Host.Split("."c)
        If labels.Length < 3 Then Throw New SydadexException($"No es una dirección github válida (github://propietario.repositorio.rama/ruta): {uri}")
        Owner = labels.First
        Name = String.Join(".", labels.Skip(1).Take(labels.Length - 2))
        Branch = labels.Last
        Path = Uri.UnescapeDataString(uri.AbsolutePath).Trim("/"c)
    End Sub
End Class

''' <summary>A folder of a branch of a GitHub repository (contents and git data APIs).</summary>
<MarkAttribute(CustomProtocols.github)>
Public Class GitHubDirectoryLocation
    Implements IDirectoryLocation, IGitHubLocation

    Public Property RepositoryOwner As String Implements IGitHubLocation.RepositoryOwner
    Public Property RepositoryName As String Implements IGitHubLocation.RepositoryName
    Public Property Branch As String Implements IGitHubLocation.Branch
    ''' <summary>Folder path in the repository, without leading or trailing slash ("" at the root).</summary>
    Public Property Path As String Implements IGitHubLocation.Path
    Public Property Token As IGitHubToken Implements IGitHubLocation.Token

    Public Sub New(owner As String, name As String, branch As String, path As String, token As IGitHubToken)
        RepositoryOwner = owner
        RepositoryName = name
        Me.Branch = branch
        ' Backslashes become slashes and outer slashes are dropped, so "\docs\" and "docs/" are
        ' both stored as "docs". Nothing is stored as "", which means the repository root.
        Me.Path = If(path, "").Replace("\"c, "/"c).Trim("/"c)
        Me.Token = token
    End Sub

    Public Sub New(uri As Uri)
        Me.New(New GitHubAddress(uri))
    End Sub

    Private Sub New(address As GitHubAddress)
        ' Addresses carry no token, so locations built from an address have Token set to Nothing.
        Me.New(address.Owner, address.Name, address.Branch, address.Path, Nothing)
    End Sub

    Public Sub New(path As String)
        Me.New(New Uri(path))
    End Sub

    Public ReadOnly Property Repository As GitHubRepository
        Get
            ' A new wrapper is built on every read; it shares this location's token.
            Return New GitHubRepository(RepositoryOwner, RepositoryName, Token)
        End Get
    End Property

    Friend ReadOnly Property Client As Octokit.GitHubClient
        Get
            ' Every API call of this class goes through the token's client.
            Return Token.OctokitClient
        End Get
    End Property

    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName
        Get
            ' The root folder has no path segment of its own, so it takes the repository name.
            Return If(Path = "", RepositoryName, Path.Split("/"c).Last)
        End Get
    End Property

    Public ReadOnly Property Localizator As String Implements ILocation.Localizator
        Get
            Return $"github://{RepositoryOwner}.{RepositoryName}.{Branch}/{If(Path = "", "", Path & "/")}"
        End Get
    End Property

    Friend Function Combined(relative As String) As String
        ' The relative part is normalized as in the constructor. At the root it is returned alone;
        ' otherwise it is joined to Path, so "docs" plus "img\a.png" gives "docs/img/a.png".
        relative = relative.Replace("\"c, "/"c).Trim("/"c)
        Return If(Path = "", relative, $"{Path}/{relative}")
    End Function

    ''' <summary>Blob entries of the branch below this folder.</summary>
    Private Function Entries() As IEnumerable(Of TreeItem)
        ' The trailing slash in the prefix keeps a sibling such as "docs2/x" from matching the
        ' folder "docs". An empty prefix keeps the whole tree. Both trees and blobs are returned,
        ' whatever the summary says.
        Dim prefix = If(Path = "", "", Path & "/")
        Return Client.Git.Tree.GetRecursive(RepositoryOwner, RepositoryName, Branch).GetAwaiter.GetResult.Tree.
            Where(Function(t) t.Path.StartsWith(prefix, StringComparison.Ordinal)).ToList
    End Function

    ''' <summary>Git keeps no empty folders: a folder exists once it holds a file.</summary>
    Public Sub Create() Implements IDirectoryLocation.Create
    End Sub

    Public Sub Delete() Implements ILocation.Delete
        ' Each file deletion is its own commit, so a folder of n files makes n commits.
        For Each file In GetFiles("*", IO.SearchOption.AllDirectories)
            file.Delete()
        Next
    End Sub

    Public Function Exists() As Boolean Implements ILocation.Exists
        Try
            ' The root is taken to exist without calling the API. For any other folder, at least
            ' one entry under its prefix must exist. A missing branch or repository raises
            ' NotFoundException, which reads as False.
            Return Path = "" OrElse Entries().Any
        Catch ex As NotFoundException
            Return False
        End Try
    End Function

    Public Function ParentDirectory() As IDirectoryLocation Implements ILocation.ParentDirectory
        If Path = "" Then Return Nothing
        ' For example, "a/b/c" gives "a/b" and "a" gives "", which is the root.
        Dim parent = If(Path.Contains("/"), Path.Substring(0, Path.LastIndexOf("/"c)), "")
        Return New GitHubDirectoryLocation(RepositoryOwner, RepositoryName, Branch, parent, Token)
    End Function

    Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
        Return New GitHubFileLocation(RepositoryOwner, RepositoryName, Branch, Combined(filePath), Token)
    End Function

    Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
        Return New GitHubDirectoryLocation(RepositoryOwner, RepositoryName, Branch, Combined(directoryPath), Token)
    End Function

    Public Function GetFiles(pattern As String, mode As IO.SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles
        ' The prefix length counts the separating slash, so Substring leaves the part of the path
        ' below this folder.
        Dim prefixLength = If(Path = "", 0, Path.Length + 1)
        ' The wildcard pattern becomes an anchored, case-insensitive regex. "*.md" escapes to
        ' "\*\.md" and then becomes "^.*\.md$". The regex is matched against the file name only,
        ' never the folder part.
        Dim regex As New Text.RegularExpressions.Regex("^" & Text.RegularExpressions.Regex.Escape(If(pattern, "*")).Replace("\*", ".*").Replace("\?", ".") & "$", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' With TopDirectoryOnly, only entries whose remaining path has no slash are kept. With
        ' Path "docs", "docs/a.md" stays but "docs/x/b.md" is left out.
        Return Entries().Where(Function(t) t.Type.Value = TreeType.Blob AndAlso
                                           (mode = IO.SearchOption.AllDirectories OrElse Not t.Path.Substring(prefixLength).Contains("/")) AndAlso
                                           regex.IsMatch(t.Path.Split("/"c).Last)).
            Select(Function(t) CType(New GitHubFileLocation(RepositoryOwner, RepositoryName, Branch, t.Path, Token), FileLocation)).ToList
    End Function

    Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories
        Dim prefixLength = If(Path = "", 0, Path.Length + 1)
        ' Only tree entries directly below this folder count as subfolders.
        Return Entries().Where(Function(t) t.Type.Value = TreeType.Tree AndAlso Not t.Path.Substring(prefixLength).Contains("/")).
            Select(Function(t) CType(New GitHubDirectoryLocation(RepositoryOwner, RepositoryName, Branch, t.Path, Token), IDirectoryLocation)).ToList
    End Function

    ''' <summary>Paths of every file below the folder, relative to it.</summary>
    Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
        Dim prefixLength = If(Path = "", 0, Path.Length + 1)
        ' Paths come back relative to this folder. With Path "docs", "docs/x/y.md" gives "x/y.md".
        ' These are the paths PushDirectory joins back onto its target.
        Return Entries().Where(Function(t) t.Type.Value = TreeType.Blob).Select(Function(t) t.Path.Substring(prefixLength)).ToList
    End Function

End Class

''' <summary>A file of a branch of a GitHub repository; each write or delete is a commit.</summary>
<MarkAttribute(CustomProtocols.github)>
Public Class GitHubFileLocation
    Inherits FileLocation
    Implements IGitHubLocation

    Public Property RepositoryOwner As String Implements IGitHubLocation.RepositoryOwner
    Public Property RepositoryName As String Implements IGitHubLocation.RepositoryName
    Public Property Branch As String Implements IGitHubLocation.Branch
    Public Property Path As String Implements IGitHubLocation.Path
    Public Property Token As IGitHubToken Implements IGitHubLocation.Token

    Public Sub New(owner As String, name As String, branch As String, path As String, token As IGitHubToken)
        MyBase.New()
        RepositoryOwner = owner
        RepositoryName = name
        Me.Branch = branch
        ' The path is normalized like a folder path, slashes only and no outer slash, because the
        ' API uses it as is.
        Me.Path = path.Replace("\"c, "/"c).Trim("/"c)
        Me.Token = token
    End Sub

    Public Sub New(uri As Uri)
        Me.New(New GitHubAddress(uri))
    End Sub

    Private Sub New(address As GitHubAddress)
        Me.New(address.Owner, address.Name, address.Branch, address.Path, Nothing)
    End Sub

    Public Sub New(path As String)
        Me.New(New Uri(path))
    End Sub

    Private ReadOnly Property Client As Octokit.GitHubClient
        Get
            Return Token.OctokitClient
        End Get
    End Property

    Public Overrides ReadOnly Property FileName As String
        Get
            ' The last segment of the path, e.g. "a.md" for "docs/a.md".
            Return Path.Split("/"c).Last
        End Get
    End Property

    Public Overrides ReadOnly Property Localizator As String
        Get
            Return $"github://{RepositoryOwner}.{RepositoryName}.{Branch}/{Path}"
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean = False

    ''' <summary>Sha of the file on the branch, or Nothing when it is not there.</summary>
    Private Function CurrentSha() As String
        Try
            ' The file's blob sha on the branch. An empty answer gives Nothing through
            ' FirstOrDefault, and a missing file gives Nothing through the catch. Exists,
            ' WriteStream and Delete all rely on this Nothing.
            Return Client.Repository.Content.GetAllContentsByRef(RepositoryOwner, RepositoryName, Path, Branch).GetAwaiter.GetResult.FirstOrDefault?.Sha
        Catch ex As NotFoundException
            Return Nothing
        End Try
    End Function

    Public Overrides Sub WriteStream(stream As IO.Stream)
        ' The whole stream is buffered in memory because the contents API takes the complete file
        ' as base64.
        Dim buffer As New IO.MemoryStream
        stream.CopyTo(buffer)
        Dim content = Convert.ToBase64String(buffer.ToArray)
        Dim message = $"Update {Path}"
        ' The sha is read just before the write. Updating an existing file through the contents
        ' API requires its current blob sha; without one, the file is created instead.
        Dim sha = CurrentSha()
        If sha Is Nothing Then
            Client.Repository.Content.CreateFile(RepositoryOwner, RepositoryName, Path, New CreateFileRequest(message, content, Branch, False)).GetAwaiter.GetResult()
        Else
            Client.Repository.Content.UpdateFile(RepositoryOwner, RepositoryName, Path, New UpdateFileRequest(message, content, sha, Branch, False)).GetAwaiter.GetResult()
        End If
    End Sub

    Public Overrides Function ReadStream() As IO.Stream
        ' The raw bytes are fetched in full and handed back as an in-memory stream, so the caller
        ' gets a stream that can seek.
        Return New IO.MemoryStream(Client.Repository.Content.GetRawContentByRef(RepositoryOwner, RepositoryName, Path, Branch).GetAwaiter.GetResult)
    End Function

    Public Overrides Sub UpdateReadOnlyState()
    End Sub

    Public Overrides Function Exists() As Boolean
        Return CurrentSha() IsNot Nothing
    End Function

    Public Overrides Sub Delete()
        Dim sha = CurrentSha()
        ' Deleting a file that isn't there does nothing and makes no commit.
        If sha Is Nothing Then Return
        Client.Repository.Content.DeleteFile(RepositoryOwner, RepositoryName, Path, New DeleteFileRequest($"Delete {Path}", sha, Branch)).GetAwaiter.GetResult()
    End Sub

    Public Overrides Function ParentDirectory() As IDirectoryLocation
        ' A file at the root gets the root folder (path "") as its parent, never Nothing.
        Dim parent = If(Path.Contains("/"), Path.Substring(0, Path.LastIndexOf("/"c)), "")
        Return New GitHubDirectoryLocation(RepositoryOwner, RepositoryName, Branch, parent, Token)
    End Function

End Class

Partial Public Class GitHubRepository

    ''' <summary>Commits every file of the source folder below the target folder, in one commit on the target's branch.</summary>
    Public Sub PushDirectory(commitMessage As String, source As IDirectoryLocation, target As GitHubDirectoryLocation, engine As EngineContext)
        ' Builds one commit in this order: read the branch head, take its commit's tree as the
        ' base, upload each file as a blob, create the tree and the commit, and only then move the
        ' branch. Any failure before the last step leaves the branch unchanged.
        Dim git = target.Client.Git
        Dim head = git.Reference.Get(Owner, RepositoryName, $"heads/{target.Branch}").GetAwaiter.GetResult
        Dim parent = git.Commit.Get(Owner, RepositoryName, head.Object.Sha).GetAwaiter.GetResult
        ' Basing the new tree on the parent's tree keeps every file not listed here. Entries only
        ' add or replace paths, so nothing is removed.
        Dim tree As New NewTree With {.BaseTree = parent.Tree.Sha}
        For Each relative In source.GetAllPaths
            Dim blob = git.Blob.Create(Owner, RepositoryName, New NewBlob With {
                .Content = Convert.ToBase64String(source.CombineFile(relative).ReadAllBytes), .Encoding = EncodingType.Base64}).GetAwaiter.GetResult
            ' Mode 100644 marks a regular, non-executable file. The path is the source's relative
            ' path placed under the target folder.
            tree.Tree.Add(New NewTreeItem With {.Path = target.Combined(relative), .Mode = "100644", .Type = TreeType.Blob, .Sha = blob.Sha})
        Next
        Dim newTree = git.Tree.Create(Owner, RepositoryName, tree).GetAwaiter.GetResult
        ' The new commit has the old head as its single parent.
        Dim commit = git.Commit.Create(Owner, RepositoryName, New NewCommit(commitMessage, newTree.Sha, parent.Sha)).GetAwaiter.GetResult
        git.Reference.Update(Owner, RepositoryName, $"heads/{target.Branch}", New ReferenceUpdate(commit.Sha)).GetAwaiter.GetResult()
    End Sub

End Class
