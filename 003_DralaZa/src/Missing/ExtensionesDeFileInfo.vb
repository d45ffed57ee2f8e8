Imports System.IO

Partial Public Module ExtensionesDeFileInfo

    ''' <summary>The file that marks a folder's snapshot (SyncAction.DirectorySnapshotMark).</summary>
    Public Function SnapshotMark(dir As DirectoryInfo) As FileInfo
        Return New FileInfo(Path.Combine(dir.FullName, SyncAction.DirectorySnapshotMark))
    End Function

    ''' <summary>The file of the same name in the folder, copied there first when it isn't there yet.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function CopyIfNotExistsTo(file As FileInfo, dir As DirectoryInfo) As FileInfo
        Dim target As New FileInfo(Path.Combine(dir.FullName, file.Name))
        If Not target.Exists Then
            dir.Create()
            file.CopyTo(target.FullName)
            target.Refresh()
        End If
        Return target
    End Function

End Module
