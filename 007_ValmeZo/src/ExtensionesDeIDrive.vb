' Turns accessible path trees, or plain path strings, into file locations on a drive; the string
' overload wraps its paths and hands them to the tree overload.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeIDrive
    <Extension>
    Public Function CreateFileLocationsFromAccessiblePaths(drive As IDrive, paths As IEnumerable(Of AccessiblePath)) As IEnumerable(Of IFileLocation)
        ' Flattens every item of every tree and keeps only files; ToList makes the drive create
        ' each location once, now, rather than on every enumeration.
        Return paths.SelectMany(Function(p) p.AllItems).Where(Function(path) path.IsFile).
                                    Select(Function(path) drive.CreateFileLocation(path.FullPath())).ToList()
    End Function

    <Extension>
    Public Function CreateFileLocationsFromPaths(drive As IDrive, paths As IEnumerable(Of String)) As IEnumerable(Of IFileLocation)
        ' All the strings become one AccessiblePath, wrapped in a one-element array.
        Dim accPaths = {paths.ToAccessiblePath()}
        Return CreateFileLocationsFromAccessiblePaths(drive, accPaths)
    End Function
End Module
