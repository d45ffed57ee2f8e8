Imports System.IO

Partial Public Module ExtensionesDeFileInfo

    ''' <summary>The file that marks a folder's snapshot (SyncAction.DirectorySnapshotMark).</summary>
    Public Function SnapshotMark(dir As DirectoryInfo) As FileInfo
        Return New FileInfo(Path.Combine(dir.FullName, SyncAction.DirectorySnapshotMark))
    End Function

End Module
