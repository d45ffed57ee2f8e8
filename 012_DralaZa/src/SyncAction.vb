' Base for a one-way sync of a local directory to a target, with subclasses supplying file access
' through Exists, ReadOnTarget, DeleteOnTarget and UploadOnTarget. A snapshot of the source tree,
' stored on the target as DirectorySnapshot.txt, records what the last run sent. Invoke compares
' that snapshot with a fresh one, applies each alteration, and then replaces the stored snapshot.
Imports Crono
Imports Sydadex.Sql
Imports ValmeZo
Imports System.IO

Public MustInherit Class SyncAction
    Inherits Common.EngineAction

    Public Const DirectorySnapshotMark As String = "DirectorySnapshot.txt"

    Public Property SourceDirectory As DirectoryInfo
    ''' <summary>
    ''' Holds the alterations from the latest Invoke, set before they are applied.
    ''' </summary>
    Friend Alterations As IEnumerable(Of SnapshotAlteration)

    Public MustOverride Function [Exists](path As String, engine As EngineContext) As Boolean
    Public MustOverride Function ReadOnTarget(path As String, engine As EngineContext) As String
    Public MustOverride Sub DeleteOnTarget(path As String, engine As EngineContext)
    Public MustOverride Sub UploadOnTarget(fileInfo As FileInfo, path As String, engine As EngineContext)

    Public Overrides Sub Invoke(engine As Common.EngineContext)

        If SourceDirectory Is Nothing Then Throw New CronoException(Language.Literals.SourceDirectoryMustBeSpecified)

        Dim targetSnapshot = GetTargetSnapshot(engine)

        ' Without a stored snapshot, the source is compared with an empty one.
        If targetSnapshot Is Nothing Then
            targetSnapshot = New SnapshotDirectoryInfo
        Else
            ' A stored snapshot taken of another source directory stops the run, so one target is
            ' never filled from two sources.
            If Not targetSnapshot.Directory.EsIgualA(SourceDirectory) Then
                Throw New CronoException(
                    Language.Literals.ExistingSnapshotInDestinationFolderNotMatchLocationInSourceFolder _
                    .AddLine($"Source: {SourceDirectory?.ToString}").AddLine($"Target: {targetSnapshot?.Directory?.ToString}"))
            End If
        End If

        Logger.WriteLine(String.Format(Language.Literals.ReadingDirectoryColonParameter, SourceDirectory.FullName))
        Dim curSnapshot = New SnapshotDirectoryInfo(SourceDirectory)

        Logger.WriteLine(Language.Literals.LookingForDifferences)

        Alterations = targetSnapshot.GetAlterations(curSnapshot)

        For Each alteration In Alterations
            Dim path = alteration.Path
            ' Modified files are removed first, so the existence check before upload finds nothing
            ' and the new copy is sent.
            If alteration.Status = AlterationStatus.Deleted Or alteration.Status = AlterationStatus.Modified Then
                If Exists(path, engine) Then
                    DeleteOnTarget(path, engine)
                Else
                    Logger.WriteLine(String.Format(Language.Literals.NotNeededToDeleteFileBecauseNotExistsColonParameter, path))
                End If
            End If
            If Not alteration.Status = AlterationStatus.Deleted Then
                If Exists(path, engine) Then
                    Throw New NotImplementedException
                Else
                    UploadOnTarget(alteration.FileInfo, alteration.Path, engine)
                End If
            End If
        Next

        ' The new snapshot is written only after all alterations are applied, so a run that throws
        ' earlier leaves the old snapshot on the target.
        Dim tmp = TempDirectory.GetTempFile(FileExtensions.txt)
        tmp.WriteText(curSnapshot.CronoSerialize)

        Dim path_ As String = DirectorySnapshotMark
        If Exists(path_, engine) Then
            DeleteOnTarget(path_, engine)
        End If

        UploadOnTarget(tmp, path_, engine)

        tmp.Delete()

    End Sub

    Public Function GetTargetSnapshot(engine As EngineContext) As SnapshotDirectoryInfo
        Dim path As String = DirectorySnapshotMark
        If Exists(path, engine) Then
            Dim text = ReadOnTarget(path, engine)
            Return text.CronoDeserialize(Of SnapshotDirectoryInfo)
        End If
        Return Nothing
    End Function

End Class
