' Sync target that is a local directory, with each target path resolved under TargetDirectory.
' Invoke rejects nesting of either folder inside the other and creates the target before running
' the base sync.
Imports Crono
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO

<SDL("SYNC TO DIRECTORY")>
<Category("Sistema")>
Public Class SyncDirectoryAction
    Inherits SyncAction

    Public Property TargetDirectory As DirectoryInfo

    Public Overrides Sub Invoke(engine As EngineContext)

        If TargetDirectory Is Nothing Then Throw New CronoException(Language.Literals.DestinationDirectoryMustBeSpecified)

        ' Nesting either way would make the tree being copied and its copies overlap.
        If SourceDirectory.Contains(TargetDirectory) Then Throw New CronoException(Language.Literals.DestinationFolderCannotBeInsideSourceFolder)
        If TargetDirectory.Contains(SourceDirectory) Then Throw New CronoException(Language.Literals.SourceFolderCannotBeInsideDestinationFolder)

        TargetDirectory.CreateIfNotExists()

        MyBase.Invoke(engine)

    End Sub

    Public Overrides Function ReadOnTarget(path As String, engine As EngineContext) As String
        Dim asd = TargetDirectory.Combine(path)
        Return asd.ReadAllText()
    End Function

    Public Overrides Function [Exists](path As String, engine As EngineContext) As Boolean
        Dim asd = TargetDirectory.Combine(path)
        Return asd.ExistsNow()
    End Function

    Public Overrides Sub DeleteOnTarget(path As String, engine As EngineContext)
        Dim asd = TargetDirectory.Combine(path)
        asd.DeleteIfExists(Nothing)
    End Sub

    Public Overrides Sub UploadOnTarget(fileInfo As FileInfo, path As String, engine As EngineContext)
        Dim dest = TargetDirectory.Combine(path)
        ' CopyTo without an overwrite flag throws when the file already exists, which is why the
        ' base deletes modified files and the old snapshot first.
        fileInfo.CopyTo(dest.FullName)
    End Sub


End Class
