' Presents one file of a branch in a locally mirrored bare git repository as a read-only
' FileLocation. It is addressed by the same gitlocal URI scheme as the folder locations. The tree
' entry is found lazily by indexing the branch's root tree. That root tree is itself fetched
' lazily from GitLocalMirror unless a caller passed one in. Flags keep a missing result from being
' looked up again. Reads go through Blob, which checks existence first. Writing, deleting and
' updating the read-only state throw NotImplementedException.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql
Imports LibGit2Sharp

<MarkAttribute(CustomProtocols.GitLocal)>
Public Class GitLocalFileLocation
    Inherits FileLocation

    Public Sub New(entry As TreeEntry, rootTree As Tree, baseUri As Uri)
        Me.New(entry.Path, rootTree:=rootTree, baseUri)
        ' Keeps the known entry so Entry never has to search the root tree.
        _Entry = entry
    End Sub
    Public Sub New(path As String, rootTree As Tree, baseUri As Uri)
        MyBase.New()
        _RootTree = rootTree
        _RootTreeCalculated = rootTree IsNot Nothing
        Me.BaseUri = baseUri
        ' The path is stored without a leading slash because it is used directly as the tree
        ' indexer key.
        _Path = path.ToWebSlashes()
    End Sub
    Public Sub New(path As String)
        Me.New(New GenericPathString(path))
    End Sub
    Public Sub New(path As GenericPathString)
        ' Only the URI host is kept as the base; the path part becomes the repository-relative
        ' file path.
        Me.New(path.Path.TrimStartingSlash(), Nothing, GitLocalMirror.BaseUri(path))
    End Sub

    Private ReadOnly BaseUri As Uri

    Public Overrides ReadOnly Property IsReadOnly As Boolean = True
    Public Overrides ReadOnly Property FileName As String
        Get
            Return Me.Path.SplitSlashes().Last
        End Get
    End Property
    Public Overrides ReadOnly Property Localizator As String
        Get
            Return Me.BaseUri.CombineUrl(Me.Path.TrimStartingSlash()).ToString()
        End Get
    End Property

    Public ReadOnly Property RepositoryOwner As String
        Get
            Return Me.BaseUri.Host.Split(".").First
        End Get
    End Property
    Public ReadOnly Property RepositoryName As String
        Get
            ' For host "owner.my.repo.main" this gives "my.repo": every part between the owner and
            ' the final branch part.
            Return Me.BaseUri.Host.Split(".").Skip(1).AllButLast.Join(".")
        End Get
    End Property
    Public ReadOnly Property Branch As String
        Get
            Return Me.BaseUri.Host.Split(".").Last
        End Get
    End Property
    Public ReadOnly Property Path As String
    Public ReadOnly Property Entry As TreeEntry
        Get
            If _Entry Is Nothing AndAlso Not _EntryCalculated Then
                ' Nothing when the root tree is unavailable or no entry exists at this path.
                _Entry = Me.RootTree?(Me.Path)
                _EntryCalculated = True
            End If
            Return Me._Entry
        End Get
    End Property
    Private _Entry As TreeEntry
    Private _EntryCalculated As Boolean

    Private ReadOnly Property RootTree As Tree
        Get
            If _RootTree Is Nothing AndAlso Not _RootTreeCalculated Then
                _RootTree = GitLocalMirror.RootTree(Me.BaseUri)
                _RootTreeCalculated = True
            End If
            Return Me._RootTree
        End Get
    End Property
    Private _RootTree As Tree
    Private _RootTreeCalculated As Boolean

    Private Function Blob() As Blob
        ' Reading a missing path, or a path that names a folder, raises SydadexException rather
        ' than a cast error.
        If Not Me.Exists() Then Throw New SydadexException(ValmeZo.Language.Literals.ItDoesNotExistsTheFileParameterBetweenQuotes.FormatWith(Me.Localizator))
        Return Me.Entry.Target.Cast(Of Blob)()
    End Function
    Public Overrides Sub WriteStream(stream As Stream)
        Throw New NotImplementedException
    End Sub
    Public Overrides Function ReadStream() As Stream
        Return Me.Blob().GetContentStream()
    End Function
    Public Overrides Function ReadAllText() As String
        Return Me.Blob().GetContentText()
    End Function
    Public Overrides Sub UpdateReadOnlyState()
        Throw New NotImplementedException
    End Sub
    Public Overrides Function Exists() As Boolean
        ' A path that names a folder has an entry but is not a blob, so it reports False.
        Return Me.Entry IsNot Nothing AndAlso Me.Entry.TargetType = TreeEntryTargetType.Blob
    End Function
    Public Overrides Sub Delete()
        Throw New NotImplementedException
    End Sub
    Public Overrides Function ParentDirectory() As IDirectoryLocation
        ' Unlike the folder version, this never returns Nothing, and it passes on the shared root
        ' tree.
        Return New GitLocalDirectoryLocation(Me.Path.PathDirectory().TrimSlashes(), Me.RootTree, Me.BaseUri)
    End Function

End Class
