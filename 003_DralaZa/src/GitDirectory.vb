' Wraps a folder that must already be a Git repository and runs LibGit2Sharp operations on it:
' change detection, staging, committing, tagging, fetching, pushing and reading history. The
' constructor validates the folder and caches its path, and each member opens its own Repository
' from that path inside a Using block, so no handle is kept between calls. Fetch, Push and PushTag
' find the remote through HEAD's tracked branch. Commit needs something staged first, for example
' through StageAll or StageFile.
Imports System.IO
Imports Sydadex.Sql
Imports ValmeZo
Imports ValmeZo.Language

Public Class GitDirectory

    Public Property Directory As DirectoryInfo

    ''' <summary>
    ''' Cached path from which every member opens a fresh Repository.
    ''' </summary>
    Dim FullName As String

    Sub New(dir As DirectoryInfo)
        Directory = dir
        ' If the check fails, a SydadexException naming the path is thrown before FullName is set.
        If Not dir.IsGitDirectory Then Throw New SydadexException(String.Format(Literals.NotAGitRepositoryColonParameter, dir.FullName))
        FullName = Directory.FullName
    End Sub

    ''' <summary>
    ''' Implicit conversion that runs the same validation, so it can throw.
    ''' </summary>
    Public Shared Widening Operator CType(dir As DirectoryInfo) As GitDirectory
        Return New GitDirectory(dir)
    End Operator

    Public ReadOnly Property HasUncommitedChanges As Boolean
        Get
            ' Or evaluates both sides, so each check opens its own repository.
            Return HasStagedChanges() Or HasUnstagedChanges()
        End Get
    End Property

#Region "Ejecutados por el propio proceso de compilación"

    ''' <summary>
    ''' Indica si el proyecto tiene ficheros pendientes de hacer commit
    ''' </summary>
    Public Function HasStagedChanges() As Boolean
        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            ' Diffs HEAD's tree against the index; with no commits, Tip is Nothing and Nothing is
            ' passed as the old tree.
            Dim changes As LibGit2Sharp.TreeChanges = repo.Diff.Compare(Of LibGit2Sharp.TreeChanges)(repo.Head.Tip?.Tree, LibGit2Sharp.DiffTargets.Index)
            Return changes.Count > 0
        End Using
    End Function

    Public ReadOnly Property LastCommitDate As DateTimeOffset
        Get
            Using repo As New LibGit2Sharp.Repository(Me.FullName)
                ' Tip is dereferenced without a null check, so HEAD needs at least one commit.
                Return repo.Head.Tip.Committer.When
            End Using
        End Get
    End Property

    Public ReadOnly Property LastCommitMessage As String
        Get
            Using repo As New LibGit2Sharp.Repository(Me.FullName)
                ' Yields Nothing when HEAD has no commits.
                Return repo.Head.Tip?.Message.TrimAllWhitespace
            End Using
        End Get
    End Property

    Public Function HasUnstagedChanges() As Boolean
        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            ' Diffs the working directory against the index for all paths; True includes untracked
            ' files.
            Dim changes As LibGit2Sharp.TreeChanges = repo.Diff.Compare(Of LibGit2Sharp.TreeChanges)({"*"}, True)
            Return changes.Count > 0
        End Using
    End Function

    Public Sub StageAll()
        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            LibGit2Sharp.Commands.Stage(repo, "*")
        End Using
    End Sub

    Public Sub StageFile(fi As FileInfo)
        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            ' Index.Add takes a path relative to the repository root, which is found from the
            ' file's own folder.
            Dim relativePath As String = fi.RelativePathFrom(fi.Directory.GitDirectory)
            repo.Index.Add(relativePath)
            ' Persists the index to disk before the repository is disposed.
            repo.Index.Write()
        End Using
    End Sub

    Public Function GitSignature() As LibGit2Sharp.Signature

        Return New LibGit2Sharp.Signature(Device.ComputerName, "info@company.example", DateTimeOffset.Now)

    End Function

    Public Sub Commit(msg As String)
        ' Checking the index first reports an empty stage with the localized message.
        If HasStagedChanges() Then
            Using repo As New LibGit2Sharp.Repository(Me.FullName)
                repo.Commit(msg, GitSignature(), GitSignature(), Nothing)
            End Using
        Else
            Throw New SydadexException(Literals.ThereAreNoFilesInStage)
        End If

    End Sub

    Public Sub Fetch(credentials As GitHubToken)
        Dim commitLog As String = String.Empty

        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            Dim remote = repo.Network.Remotes(Me.RemoteName())
            ' Uses the remote's configured fetch refspecs with default options.
            LibGit2Sharp.Commands.Fetch(repo, remote.Name, remote.FetchRefSpecs.Select(Function(x) x.Specification), Nothing, commitLog)
        End Using

    End Sub

    Public Sub Push(credentials As GitHubToken)
        Dim remoteName As String = Me.RemoteName()
        Dim signature = Me.GitSignature

        Using repo As New LibGit2Sharp.Repository(Me.FullName)

            Dim remote = repo.Network.Remotes(remoteName)
            If remote Is Nothing Then Throw New SydadexException(String.Format(Literals.BranchNotFoundColonParameter, remoteName))

            ' Always pushes local master, whatever branch HEAD is on.
            Dim refSpec As String = "refs/heads/master"
            repo.Network.Push(remote, refSpec, credentials.PushOptions())
        End Using

    End Sub

    Public Sub ApplyAndPushGitTag(tagName As String, credentials As GitHubToken)
        ' Tags HEAD locally, then pushes the returned tag to the tracked remote.
        Dim tag As LibGit2Sharp.Tag = Me.ApplyGitTag(tagName)
        Me.PushTag(tag, credentials)
    End Sub

    Public Function ApplyGitTag(tagName As String) As LibGit2Sharp.Tag
        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            Return LibGit2Sharp.RepositoryExtensions.ApplyTag(repo, tagName)
        End Using
    End Function

    Public Sub RemoveGitTag(tagName As String)
        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            Dim tag = repo.Tags(tagName)
            repo.Tags.Remove(tag)
        End Using

    End Sub

    Public Sub PushTag(tag As LibGit2Sharp.Tag, credentials As GitHubToken)
        Dim remoteName As String = Me.RemoteName()

        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            Dim remote = repo.Network.Remotes(remoteName)
            ' The canonical name, such as refs/tags/v1, serves as the refspec.
            repo.Network.Push(remote, tag.CanonicalName, credentials.PushOptions)
        End Using

    End Sub

    Public Function RemoteName() As String
        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            ' Nothing when HEAD tracks no branch.
            Return repo.Head?.TrackedBranch?.RemoteName
        End Using
    End Function

#End Region

#Region "De tipo directory"
    Public ReadOnly Property Name As String
        Get
            Return Me.Directory.Name
        End Get
    End Property

    Public Shared Sub Init(dir As DirectoryInfo)
        ' Creates a non-bare repository in the folder.
        LibGit2Sharp.Repository.Init(dir.FullName)
    End Sub

    Public Shared Sub CloneGitRepository(gitDirectory As DirectoryInfo, repoUri As Uri, credentials As GitHubToken)
        LibGit2Sharp.Repository.Clone(repoUri.ToString, gitDirectory.FullName, credentials.CloneOptions)
    End Sub

    Public Function GitRemoteName() As String
        Using repo As New LibGit2Sharp.Repository(Me.FullName)
            Return repo.Head?.TrackedBranch?.RemoteName
        End Using
    End Function

    Public ReadOnly Iterator Property AllCommitMessages As IEnumerable(Of String)
        Get
            ' Using spans the yields, so the repository stays open until enumeration ends or the
            ' enumerator is disposed.
            Using repo As New LibGit2Sharp.Repository(Me.FullName)
                Dim commit As LibGit2Sharp.Commit = repo.Head.Tip
                While commit IsNot Nothing
                    Yield commit.Message.TrimAllWhitespace
                    ' Follows only first parents and stops after the root commit. With no commits,
                    ' nothing is yielded.
                    commit = commit.Parents.FirstOrDefault
                End While
            End Using
        End Get
    End Property
#End Region

End Class
