' Extension methods point a FileSystemWatcher at last-write changes of a single file and switch
' its events on or off. ConfigureForFile turns events off first, so a null or missing file leaves
' the watcher silent.
Imports Sydadex.Sql

Public Module ExtensionesDeFileSystemWatcher
    <Runtime.CompilerServices.Extension>
    Public Sub ConfigureForFile(watcher As IO.FileSystemWatcher, fi As IO.FileInfo)
        watcher.Desactivate()

        If fi.IsNotNullAndExists Then
            watcher.Path = fi.DirectoryName
            watcher.Filter = fi.Name
            watcher.NotifyFilter = IO.NotifyFilters.LastWrite
            watcher.EnableRaisingEvents = True
        End If
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub Desactivate(watcher As IO.FileSystemWatcher)
        watcher.EnableRaisingEvents = False
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub Activate(watcher As IO.FileSystemWatcher)
        ' A watcher that was never configured has no path, so activation is skipped for it.
        If watcher.Path.IsNullOrEmpty Then Return

        watcher.EnableRaisingEvents = True
    End Sub

End Module
