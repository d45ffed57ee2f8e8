' Presents one folder of a branch in a locally mirrored bare git repository as an
' IDirectoryLocation, addressed by a gitlocal URI whose host names owner, repository and branch.
' Constructors bring the path into a slash-wrapped form. The branch's root tree and this folder's
' own tree are looked up lazily and cached. A flag beside each cache keeps a Nothing result from
' being looked up again. Every child, parent or file location built here is handed the same root
' tree and base URI, so the mirror is consulted once per chain. Creating, deleting and listing all
' paths are not supported and throw.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql
Imports LibGit2Sharp

<MarkAttribute(CustomProtocols.GitLocal)>
Public Class GitLocalDirectoryLocation
    Implements IDirectoryLocation

    Friend ReadOnly BaseUri As Uri

    Public Sub New(rootTree As Tree, baseUri As Uri)
        Me.New(String.Empty, rootTree, baseUri)
    End Sub
    Public Sub New(path As String)
        Me.New(New GenericPathString(path))
    End Sub
    Public Sub New(path As GenericPathString)
        Me.New(path.Path, Nothing, GitLocalMirror.BaseUri(path))
    End Sub
    Friend Sub New(path As String, rootTree As Tree, baseUri As Uri)
        _RootTree = rootTree
        ' A supplied root tree counts as already resolved; passing Nothing defers the lookup to
        ' RootTree on first use.
        _RootTreeCalculated = rootTree IsNot Nothing
        Me.BaseUri = baseUri

        path = path.EmptyIfNull().ToWebSlashes()
        ' Normalizes so that "src/lib" becomes "/src/lib/" and an empty path becomes "/", which
        ' IsRoot then treats as the root.
        If Not path.StartsWith("/") Then path = "/" & path
        If Not path.EndsWith("/") Then path &= "/"
        _Path = path
    End Sub
    Private Sub New(entry As TreeEntry, rootTree As Tree, baseUri As Uri)
        Me.New(entry.Path, rootTree:=rootTree, baseUri)
        ' Setting the tree from the entry means the Tree property never indexes the root tree for
        ' this location.
        _Tree = entry.Target.Cast(Of Tree)
    End Sub

    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName
        Get
            ' For "/src/lib/" this yields "lib"; the root has no name.
            Return If(Me.IsRoot, String.Empty, Me.Path.TrimFinalSlash().SplitSlashes().Last)
        End Get
    End Property
    Public ReadOnly Property Localizator As String Implements ILocation.Localizator
        Get
            Return Me.BaseUri.CombineUrl(Me.Path.TrimStartingSlash()).ToString()
        End Get
    End Property

    Public Sub Create() Implements IDirectoryLocation.Create
        Throw New NotImplementedException()
    End Sub
    Public Sub Delete() Implements IDirectoryLocation.Delete
        Throw New NotImplementedException()
    End Sub
    Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
        Return New GitLocalFileLocation(Me.CombinedPath(filePath), Me.RootTree, Me.BaseUri)
    End Function
    Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
        Return New GitLocalDirectoryLocation(Me.CombinedPath(directoryPath), Me.RootTree, Me.BaseUri)
    End Function
    Private Function CombinedPath(relativePath As String) As String
        ' Joins this folder's path and the relative path as a URL, then takes the decoded absolute
        ' path without its leading slash, giving a repository-relative path that the constructors
        ' normalize again.
        Return Me.BaseUri.CombineUrl(Me.Path.TrimStartingSlash() & relativePath.ToWebSlashes().TrimStartingSlash()).AbsolutePath.UrlDecode().TrimStartingSlash()
    End Function
    Public Function GetFiles(pattern As String, mode As SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles
        ' Only blob entries are listed, filtered by their own name against the wildcard pattern;
        ' mode decides whether subfolders are searched.
        Return Me.Tree.GetEntries(TreeEntryTargetType.Blob, mode).Where(Function(entry As TreeEntry) entry.Name.MatchWildCards(pattern)).Select(Function(entry As TreeEntry) New GitLocalFileLocation(entry, Me.RootTree, Me.BaseUri))
    End Function
    Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories
        ' Lists only the immediate subtrees, each carrying its entry so no further lookup is
        ' needed.
        Return Me.Tree.GetEntries(TreeEntryTargetType.Tree, SearchOption.TopDirectoryOnly).Select(Function(entry As TreeEntry) New GitLocalDirectoryLocation(entry, Me.RootTree, Me.BaseUri))
    End Function
    Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
        Throw New NotImplementedException
    End Function
    Public Function Exists() As Boolean Implements IDirectoryLocation.Exists
        ' False when the mirror or branch is unavailable, when nothing is at this path, or when
        ' the path names a file.
        Return Me.Tree IsNot Nothing
    End Function
    Public Function ParentDirectory() As IDirectoryLocation Implements IDirectoryLocation.ParentDirectory
        ' The root has no parent and yields Nothing.
        Return If(Me.IsRoot, Nothing, New GitLocalDirectoryLocation(Me.Path.PathDirectory().TrimSlashes(), Me.RootTree, Me.BaseUri))
    End Function

    Public ReadOnly Property IsRoot As Boolean
        Get
            Return Sydadex.Sql.ExtensionesDeString.IsNullOrEmpty(Me.Path?.TrimSlashes())
        End Get
    End Property
    Public ReadOnly Property Path As String

    Public ReadOnly Property Tree As Tree
        Get
            If _Tree Is Nothing AndAlso Not _TreeCalculated Then
                ' The root uses the branch tree itself; other paths index the root tree, and
                ' TryCast turns a file at that path into Nothing.
                _Tree = If(Me.IsRoot, Me.RootTree, Me.RootTree?(Me.Path.TrimSlashes())?.Target.[TryCast](Of Tree)())
                _TreeCalculated = True
            End If
            Return Me._Tree
        End Get
    End Property
    Private _Tree As Tree
    Private _TreeCalculated As Boolean

    Friend ReadOnly Property RootTree As Tree
        Get
            If _RootTree Is Nothing AndAlso Not _RootTreeCalculated Then
                ' Resolved from the mirror only when no tree was passed in.
                _RootTree = GitLocalMirror.RootTree(Me.BaseUri)
                _RootTreeCalculated = True
            End If
            Return Me._RootTree
        End Get
    End Property
    Private _RootTree As Tree
    Private _RootTreeCalculated As Boolean

End Class
