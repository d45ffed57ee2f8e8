' Maps gitlocal base URIs to bare repositories under the mirror directory and resolves a branch's
' tip tree for the location classes. Opened repositories are cached in a shared concurrent
' dictionary keyed case-insensitively by full directory path. Each mirror is therefore opened once
' and reused by all locations.
Imports System.Collections.Concurrent
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql
Imports LibGit2Sharp

Friend Module GitLocalMirror

    Private ReadOnly OpenRepositories As New ConcurrentDictionary(Of String, Repository)(StringComparer.OrdinalIgnoreCase)

    Public Function BaseUri(path As GenericPathString) As Uri
        ' The host needs at least three dot-separated parts: owner, repository name, which may
        ' itself contain dots, and branch last.
        If path.Host.Split(".").Count < 3 Then Throw New SydadexException($"No es una dirección gitlocal válida (gitlocal://propietario.repositorio.rama/ruta): {path}")
        Return New Uri($"{CustomProtocols.GitLocal}://{path.Host}")
    End Function
    Public Function RepositoryDirectory(baseUri As Uri) As DirectoryInfo
        Dim hostDivided As String() = baseUri.Host.Split(".")
        Dim owner As String = hostDivided.First
        Dim repositoryName As String = hostDivided.Skip(1).AllButLast.Join(".")
        Return SydadexDirectories.MirrorDirectory.CombineDirectory($"{owner}/{repositoryName}.git".NoTranslate())
    End Function
    Public Function RootTree(baseUri As Uri) As Tree
        Dim mirrorDirectory As DirectoryInfo = RepositoryDirectory(baseUri)
        ' A missing or non-bare mirror yields Nothing, so callers report non-existence instead of
        ' failing.
        If Not mirrorDirectory.IsBareGitDirectory() Then Return Nothing
        Dim openRepository As Repository = OpenRepositories.GetOrAdd(mirrorDirectory.FullName, Function(fullName As String) New Repository(fullName))
        Dim branchName As String = baseUri.Host.Split(".").Last
        ' Only local branches match, compared case-insensitively; a missing branch or a tip
        ' without a commit gives Nothing.
        Dim localBranch As Branch = openRepository.Branches.FirstOrDefault(Function(b As Branch) Not b.IsRemote AndAlso String.Equals(b.FriendlyName, branchName, StringComparison.OrdinalIgnoreCase))
        Return If(localBranch IsNot Nothing, localBranch.Tip?.Tree, Nothing)
    End Function

End Module
